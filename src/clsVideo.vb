''' <summary>
''' Drives the host's "AlignVideo" option (the video device module handed out by
''' QST.HOptionManager). Until InitializeNew is given the option, Screen and ShowControlWindow
''' do nothing.
''' </summary>
Public Class clsVideo
    Const ErrModId As String = "clsVideo: "
    Private VideoOpt As Object = Nothing

    ''' <summary>
    ''' Keeps the option and brings its module up, so its handle exists afterwards.
    ''' </summary>
    Public Sub InitializeNew(ByVal videoOption As Object)
        Try
            VideoOpt = videoOption
            VideoOpt.Initialize()
        Catch ex As Exception
            ExceptionHandler("InitializeNew", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the option's windows and lets it go. The module itself stays with the host.
    ''' </summary>
    Public Sub Terminate()
        Try
            If VideoOpt IsNot Nothing Then
                VideoOpt.ScreenWindow.Hide()
                VideoOpt.ControlWindow.Hide()
            End If
            VideoOpt = Nothing
        Catch ex As Exception
            ExceptionHandler("Terminate", ex, ErrModId)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the alignment video.
    ''' </summary>
    Public WriteOnly Property Screen() As Boolean
        Set(ByVal value As Boolean)
            Try
                If VideoOpt Is Nothing Then Exit Property
                If value Then
                    VideoOpt.ScreenWindow.Show()
                Else
                    VideoOpt.ScreenWindow.Hide()
                End If
            Catch ex As Exception
                ExceptionHandler("Screen", ex, ErrModId)
            End Try
        End Set
    End Property

    Public Sub ShowControlWindow()
        Try
            If VideoOpt Is Nothing Then Exit Sub
            VideoOpt.ControlWindow.Show()
        Catch ex As Exception
            ExceptionHandler("ShowControlWindow", ex, ErrModId)
        End Try
    End Sub
End Class
