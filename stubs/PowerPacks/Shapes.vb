' Stand-in for Microsoft.VisualBasic.PowerPacks (the Visual Basic Power Packs line and shape controls), which cannot
' be had here. Only what the add-in's forms use: a ShapeContainer control that draws its rectangle and oval shapes.
Namespace Microsoft.VisualBasic.PowerPacks

    Public MustInherit Class Shape
        Private mBounds As New Rectangle(0, 0, 75, 23)
        Private mBackColor As Color = SystemColors.Control
        Private mBorderColor As Color = SystemColors.WindowText
        Private mFillColor As Color = Color.Transparent
        Private mVisible As Boolean = True
        Public Property Name As String
        Friend Parent As ShapeContainer

        Public Property BackColor As Color
            Get
                Return mBackColor
            End Get
            Set(ByVal value As Color)
                mBackColor = value
                Redraw()
            End Set
        End Property
        Public Property BorderColor As Color
            Get
                Return mBorderColor
            End Get
            Set(ByVal value As Color)
                mBorderColor = value
                Redraw()
            End Set
        End Property
        Public Property FillColor As Color
            Get
                Return mFillColor
            End Get
            Set(ByVal value As Color)
                mFillColor = value
                Redraw()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return mVisible
            End Get
            Set(ByVal value As Boolean)
                mVisible = value
                Redraw()
            End Set
        End Property
        Public Property Location As Point
            Get
                Return mBounds.Location
            End Get
            Set(ByVal value As Point)
                mBounds.Location = value
                Redraw()
            End Set
        End Property
        Public Property Size As Size
            Get
                Return mBounds.Size
            End Get
            Set(ByVal value As Size)
                mBounds.Size = value
                Redraw()
            End Set
        End Property
        Public Property Left As Integer
            Get
                Return mBounds.X
            End Get
            Set(ByVal value As Integer)
                Location = New Point(value, mBounds.Y)
            End Set
        End Property
        Public Property Top As Integer
            Get
                Return mBounds.Y
            End Get
            Set(ByVal value As Integer)
                Location = New Point(mBounds.X, value)
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return mBounds.Width
            End Get
            Set(ByVal value As Integer)
                Size = New Size(value, mBounds.Height)
            End Set
        End Property
        Public Property Height As Integer
            Get
                Return mBounds.Height
            End Get
            Set(ByVal value As Integer)
                Size = New Size(mBounds.Width, value)
            End Set
        End Property

        Private Sub Redraw()
            If Parent IsNot Nothing Then Parent.Invalidate()
        End Sub

        Friend Sub Draw(ByVal g As Graphics)
            If Not mVisible Then Exit Sub
            Dim r As New Rectangle(mBounds.X, mBounds.Y, mBounds.Width - 1, mBounds.Height - 1)
            ' When FillColor is transparent the shape is filled with BackColor, so a shape with
            ' default colours is painted opaque; the library paints BackColor only when BackStyle
            ' is Opaque and otherwise leaves the interior see-through.
            Using fill As New SolidBrush(If(mFillColor.A = 0, mBackColor, mFillColor)), pen As New Pen(mBorderColor)
                If fill.Color.A <> 0 Then FillShape(g, fill, r)
                DrawShape(g, pen, r)
            End Using
        End Sub
        Protected MustOverride Sub FillShape(ByVal g As Graphics, ByVal b As Brush, ByVal r As Rectangle)
        Protected MustOverride Sub DrawShape(ByVal g As Graphics, ByVal p As Pen, ByVal r As Rectangle)
    End Class

    Public Class RectangleShape
        Inherits Shape
        ''' <summary>
        ''' Only stored: the outline is always drawn with square corners, whereas the library rounds
        ''' the corners of a RectangleShape by this radius.
        ''' </summary>
        Public Property CornerRadius As Integer

        Protected Overrides Sub FillShape(ByVal g As Graphics, ByVal b As Brush, ByVal r As Rectangle)
            g.FillRectangle(b, r)
        End Sub
        Protected Overrides Sub DrawShape(ByVal g As Graphics, ByVal p As Pen, ByVal r As Rectangle)
            g.DrawRectangle(p, r)
        End Sub
    End Class

    Public Class OvalShape
        Inherits Shape

        Protected Overrides Sub FillShape(ByVal g As Graphics, ByVal b As Brush, ByVal r As Rectangle)
            g.FillEllipse(b, r)
        End Sub
        Protected Overrides Sub DrawShape(ByVal g As Graphics, ByVal p As Pen, ByVal r As Rectangle)
            g.DrawEllipse(p, r)
        End Sub
    End Class

    Public Class ShapeCollection
        Inherits System.Collections.ObjectModel.Collection(Of Shape)
        Private ReadOnly Owner As ShapeContainer

        Friend Sub New(ByVal container As ShapeContainer)
            Owner = container
        End Sub
        Public Sub AddRange(ByVal shapes() As Shape)
            For Each s As Shape In shapes
                Add(s)
            Next
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Shape)
            item.Parent = Owner
            MyBase.InsertItem(index, item)
            Owner.Invalidate()
        End Sub
    End Class

    Public Class ShapeContainer
        Inherits Control
        Public ReadOnly Property Shapes As ShapeCollection

        Public Sub New()
            Shapes = New ShapeCollection(Me)
            Dock = DockStyle.Fill
            SetStyle(ControlStyles.SupportsTransparentBackColor, True)
            BackColor = Color.Transparent
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' The first shape of the collection is in front, so it is drawn last.
            For i As Integer = Shapes.Count - 1 To 0 Step -1
                Shapes(i).Draw(e.Graphics)
            Next
        End Sub
    End Class

End Namespace
