' Stand-in for Arcadia.PowerTouch.PowerButton, a commercial control that no package registry
' serves: the members that the form's designer sets, drawn as a gradient (GradientColor1 to
' GradientColor2) with the button's text.
Namespace Arcadia.PowerTouch
    Public Class PowerButtonEnum
        Public Enum asdAppearanceStyle
            asdRegularColor
        End Enum
        Public Enum asdBorderStyle
            asdNone
        End Enum
        Public Enum asdGradientStyleVariant
            asdLightMedium
        End Enum
        Public Enum asdFlatStyle
            asdStandard
        End Enum
        Public Enum asdImageEffect
            asdAdjustOver
            asdLighten
        End Enum
        Public Enum asdXPColorScheme
            asdNormal
        End Enum
    End Class

    Public Class PowerButton
        Inherits Control

        Public Property Active As Boolean
        Public Property AppearanceStyle As PowerButtonEnum.asdAppearanceStyle
        Public Property BorderColor As Color
        Public Property BorderStyle As PowerButtonEnum.asdBorderStyle
        Public Property DisabledFont As Font
        Public Property DisabledGradient As Boolean
        Public Property DisabledGradientColor1 As Color
        Public Property DisabledGradientColor2 As Color
        Public Property DisabledImageAlign As ContentAlignment
        Public Property DownBorderColor As Color
        Public Property DownFont As Font
        Public Property DownGradient As Boolean
        Public Property DownGradientColor1 As Color
        Public Property DownGradientColor2 As Color
        Public Property DownGradientStyleVariant As PowerButtonEnum.asdGradientStyleVariant
        Public Property FlatStyle As PowerButtonEnum.asdFlatStyle
        Public Property Gradient As Boolean
        Public Property GradientColor1 As Color = SystemColors.Control
        Public Property GradientColor2 As Color = SystemColors.Control
        Public Property ImageAlign As ContentAlignment
        Public Property ImageEffectWhenMouseDown As PowerButtonEnum.asdImageEffect
        Public Property ImageEffectWhenMouseOver As PowerButtonEnum.asdImageEffect
        Public Property ImageMargins As String
        Public Property ImageTransparentColor As Color
        Public Property MenuFont As Font
        Public Property MenuForeColor As Color
        Public Property MouseInBorderColor As Color
        Public Property MouseInFont As Font
        Public Property MouseInGradient As Boolean
        Public Property MouseInGradientColor1 As Color
        Public Property MouseInGradientColor2 As Color
        Public Property ShowDefaultBorder As Boolean
        Public Property ShowMenuButtonTriangle As Boolean
        Public Property TextAlign As ContentAlignment = ContentAlignment.MiddleCenter
        Public Property TextMargins As String
        Public Property XPColorScheme As PowerButtonEnum.asdXPColorScheme

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            If Width < 1 OrElse Height < 1 Then Exit Sub
            Using pincel As New Drawing2D.LinearGradientBrush(ClientRectangle, GradientColor1, GradientColor2, Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(pincel, ClientRectangle)
            End Using
            Dim formato As TextFormatFlags = TextFormatFlags.VerticalCenter
            If TextAlign = ContentAlignment.MiddleRight Then formato = formato Or TextFormatFlags.Right
            If TextAlign = ContentAlignment.MiddleCenter Then formato = formato Or TextFormatFlags.HorizontalCenter
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor, formato)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class
End Namespace
