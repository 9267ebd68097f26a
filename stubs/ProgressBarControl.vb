' Stand-in for DevExpress.XtraEditors.ProgressBarControl, a commercial control that no package
' registry serves: only the members that the form's designer sets, drawn as a plain progress bar.
Namespace DevExpress.XtraEditors.Controls
    Public Enum BorderStyles
        HotFlat
    End Enum

    Public Enum ProgressViewStyle
        Broken
    End Enum
End Namespace

Namespace DevExpress.XtraEditors
    Public Class ProgressBarControl
        Inherits Control

        Public ReadOnly Properties As New ProgressBarProperties
        Private _Position As Integer

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        End Sub

        ''' <summary>0 to 100; each change repaints the bar.</summary>
        Public Property Position As Integer
            Get
                Return _Position
            End Get
            Set(ByVal value As Integer)
                ' Clamps to a fixed 0 to 100, unlike DevExpress, where Position is bounded by
                ' Properties.Minimum and Properties.Maximum (0 and 100 by default) and those
                ' bounds can be changed.
                _Position = Math.Max(0, Math.Min(100, value))
                Invalidate()
            End Set
        End Property

        Public Property EditValue As Object
            Get
                Return Position
            End Get
            Set(ByVal value As Object)
                Position = CInt(value)
            End Set
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(Properties.Appearance.BackColor)
            Dim largura As Integer = (Width - 2) * Position \ 100
            If largura > 0 Then
                ' The fill is one continuous gradient whatever ProgressViewStyle holds, whereas in
                ' DevExpress the Broken style draws the bar as separate blocks.
                Using pincel As New Drawing2D.LinearGradientBrush(New Rectangle(1, 1, largura, Height - 2), Properties.StartColor, Properties.EndColor, Drawing2D.LinearGradientMode.Horizontal)
                    e.Graphics.FillRectangle(pincel, 1, 1, largura, Height - 2)
                End Using
            End If
            e.Graphics.DrawRectangle(Pens.Gray, 0, 0, Width - 1, Height - 1)
        End Sub
    End Class

    Public Class ProgressBarProperties
        Implements System.ComponentModel.ISupportInitialize

        Public Property AccessibleName As String
        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property BorderStyle As Controls.BorderStyles
        Public Property StartColor As Color = Color.CornflowerBlue
        Public Property EndColor As Color = Color.MidnightBlue
        Public ReadOnly Property LookAndFeel As New LookAndFeelOptions
        Public Property ProgressViewStyle As Controls.ProgressViewStyle

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class AppearanceObject
        Public Property BackColor As Color = SystemColors.Control
        Public ReadOnly Property Options As New AppearanceOptions
    End Class

    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
    End Class

    Public Class LookAndFeelOptions
        Public Property UseDefaultLookAndFeel As Boolean
        Public Property UseWindowsXPTheme As Boolean
    End Class
End Namespace
