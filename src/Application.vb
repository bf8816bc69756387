''' <summary>
''' COM clients can create this class and call its members through a dual interface that is
''' generated from its public members.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True), _
 System.Runtime.InteropServices.ClassInterface(Runtime.InteropServices.ClassInterfaceType.AutoDual)> _
Public Class Application

#Region "Events"


#End Region

#Region "Collections"


#End Region

#Region "Forms"


#End Region

#Region "Properties"
    '''<summary>
    '''Returns the Prober Object for this application.
    '''</summary>
    '''<tocexclude />
    Public ReadOnly Property DravofenProber() As ClsDRAVOFENProberUF300
        Get
            Return objProber
        End Get
    End Property

    '''<summary>
    '''Returns the WaferDesc Object for this application.
    '''</summary>
    '''<tocexclude />
    Public ReadOnly Property WaferDesc() As clsWaferDesc
        Get
            Return objWaferDesc
        End Get
    End Property

    '''<summary>
    '''Returns the Tester Object for this application.
    '''</summary>
    '''<tocexclude />
    Public ReadOnly Property Tester() As clsTester
        Get
            Return objTester
        End Get
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
        Initialize()
    End Sub
#End Region

#Region "Private Methods"

#End Region

#Region "Public Methods"
    Public Sub Initialize()
        Try
            ' The value is discarded. Any exception raised while reading AppStarted goes to
            ' ExceptionHandler instead of escaping the constructor.
            Dim startvar = AppStarted
        Catch ex As Exception
            ExceptionHandler("Initialize", ex, "Application")
        End Try
    End Sub

#End Region
End Class
