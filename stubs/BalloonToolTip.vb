' Stands in for an outside balloon-tooltip control (namespace Ai.Control): a tooltip showing, per
' control, a title and a picture. Written as a thin owner-drawn layer over the WinForms ToolTip.

Namespace Ai.Control

    Public Class ToolTip
        Inherits System.Windows.Forms.ToolTip

        Private ReadOnly _images As New Dictionary(Of System.Windows.Forms.Control, Image)
        Private ReadOnly _titleFont As New Font(SystemFonts.DefaultFont, FontStyle.Bold)
        Private _enableAutoClose As Boolean = True

        Private Const Margin As Integer = 4

        Public Sub New()
            MyBase.New()
            OwnerDraw = True
        End Sub

        Public Sub New(container As System.ComponentModel.IContainer)
            MyBase.New(container)
            OwnerDraw = True
        End Sub

        ''' <summary>
        ''' Kept for the designer; the tip shows without animation.
        ''' </summary>
        Public Property AnimationSpeed As Integer

        ''' <summary>
        ''' False keeps the tip open while the mouse stays on the control.
        ''' </summary>
        Public Property EnableAutoClose As Boolean
            Get
                Return _enableAutoClose
            End Get
            Set(value As Boolean)
                _enableAutoClose = value
                AutoPopDelay = If(value, 5000, Short.MaxValue)
            End Set
        End Property

        Public Sub SetToolTipTitle(control As System.Windows.Forms.Control, title As String)
            SetToolTip(control, title)
        End Sub

        Public Sub SetToolTipImage(control As System.Windows.Forms.Control, image As Image)
            _images(control) = image
            If String.IsNullOrEmpty(GetToolTip(control)) Then SetToolTip(control, " ")
        End Sub

        Private Function ImageOf(control As System.Windows.Forms.Control) As Image
            Dim img As Image = Nothing
            If control IsNot Nothing Then _images.TryGetValue(control, img)
            Return img
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _titleFont.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Private Sub ToolTip_Popup(sender As Object, e As PopupEventArgs) Handles Me.Popup
            Dim text As String = GetToolTip(e.AssociatedControl)
            Dim textSize As Size = TextRenderer.MeasureText(text, _titleFont)
            Dim img As Image = ImageOf(e.AssociatedControl)
            Dim width As Integer = textSize.Width
            Dim height As Integer = textSize.Height
            If img IsNot Nothing Then
                width = Math.Max(width, img.Width)
                height += Margin + img.Height
            End If
            e.ToolTipSize = New Size(width + 2 * Margin, height + 2 * Margin)
        End Sub

        Private Sub ToolTip_Draw(sender As Object, e As DrawToolTipEventArgs) Handles Me.Draw
            e.DrawBackground()
            e.DrawBorder()
            TextRenderer.DrawText(e.Graphics, e.ToolTipText, _titleFont, New Point(e.Bounds.X + Margin, e.Bounds.Y + Margin), SystemColors.InfoText)
            Dim img As Image = ImageOf(e.AssociatedControl)
            If img IsNot Nothing Then
                Dim textHeight As Integer = TextRenderer.MeasureText(e.ToolTipText, _titleFont).Height
                e.Graphics.DrawImage(img, e.Bounds.X + Margin, e.Bounds.Y + 2 * Margin + textHeight, img.Width, img.Height)
            End If
        End Sub

    End Class

End Namespace
