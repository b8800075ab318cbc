' Stand-in for the FarPoint.Win border types of the FarPoint Spread for Windows Forms control: only the
' members that the Reports form calls. Not the vendor's code. Borders are kept as set and not drawn.
Namespace FarPoint.Win

    Public Enum ComplexBorderSideStyle
        None = 0
        ThinLine = 1
        MediumLine = 2
    End Enum

    Public Class ComplexBorderSide
        Private ReadOnly _style As ComplexBorderSideStyle

        Public Sub New(style As ComplexBorderSideStyle)
            _style = style
        End Sub
    End Class

    Public Class ComplexBorder
        Private ReadOnly _sides As ComplexBorderSide()

        ' One side for all four edges.
        Public Sub New(side As ComplexBorderSide)
            _sides = New ComplexBorderSide() {side, side, side, side}
        End Sub

        Public Sub New(side1 As ComplexBorderSide, side2 As ComplexBorderSide, side3 As ComplexBorderSide, side4 As ComplexBorderSide)
            _sides = New ComplexBorderSide() {side1, side2, side3, side4}
        End Sub
    End Class

End Namespace
