' Stand-in for the third-party NineRays.Win.Widgets control library, which no registry serves.
' Only the members VELNEZA calls: a DigitalLED that draws its Text in the active digit colour on
' its background, and a Light that paints its BackColor. Built to NineRays.Win.Widgets.dll.
Imports System.Drawing
Imports System.Windows.Forms

Namespace NineRays.Win.Widgets

    Public Enum BevelStyle
        None = 0
        Flat = 1
        Raised = 2
        Sunken = 3
    End Enum

    Public Class Bevel
        Public Property InnerBorder As Boolean
        Public Property OutterBorder As Boolean
        Public Property Style As BevelStyle
    End Class

    Public Class Digits
        Public Property ActiveColor As Color = Color.Lime
        Public Property InactiveColor As Color = Color.Black
        Public Property AntiAlias As Boolean
        Public Property DigitHeight As Single = 24
        Public Property DigitWidth As Single = 12
        Public Property DigitSpace As Single = 4
        Public Property SegmentSpace As Single = 1
        Public Property SegmentThickness As Single = 3
    End Class

    Public Class DigitalLED
        Inherits Control

        Public ReadOnly Property Bevel As New Bevel()
        Public ReadOnly Property Digits As New Digits()

        Public Sub New()
            SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.OptimizedDoubleBuffer, True)
            BackColor = Color.Black
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub

        ''' <summary>
        ''' Unlike the library's DigitalLED, which draws its digits as segments, this stub writes
        ''' Text in a bold monospace font sized from DigitHeight and ignores InactiveColor, the
        ''' other Digits sizes and AntiAlias; a Flat bevel is drawn Raised.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Using f As New Font(FontFamily.GenericMonospace, Math.Max(6.0F, Digits.DigitHeight * 0.75F), FontStyle.Bold, GraphicsUnit.Pixel),
                  b As New SolidBrush(Digits.ActiveColor)
                Dim fmt As New StringFormat() With {.Alignment = StringAlignment.Far, .LineAlignment = StringAlignment.Center}
                e.Graphics.DrawString(Text, f, b, ClientRectangle, fmt)
            End Using
            If Bevel.Style <> BevelStyle.None Then
                ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle,
                    If(Bevel.Style = BevelStyle.Sunken, Border3DStyle.Sunken, Border3DStyle.Raised))
            End If
        End Sub
    End Class

    Public Class Light
        Inherits Control

        Public ReadOnly Property Bevel As New Bevel()

        Protected Overrides Sub OnBackColorChanged(e As EventArgs)
            MyBase.OnBackColorChanged(e)
            Invalidate()
        End Sub
    End Class

End Namespace
