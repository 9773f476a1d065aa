' Shows a cross section's inertia results in a three-column grid (property, value, units) next to
' a drawing of the section. On load it copies the caller's drawing Parameters into the drawing
' control and sets the toolbar check states from them. It then fills the grid from the section's
' InertiaResults, or with placeholder text in demo mode, and finally repaints and fits the
' drawing. Toolbar clicks toggle drawing options or pan and zoom modes and refresh the control. On
' closing, the control's parameters are cloned back into the public Parameters field. Section and
' Parameters have to be assigned before the form is shown.
Imports System.ComponentModel
Imports NumberFormatter.Number
Imports DrawControl

Public Class InertiaDataResultsForm
    ''' <summary>
    ''' Must be assigned before the form loads: Load reads its axis names, units and inertia
    ''' results, and then hands it to the drawing control.
    ''' </summary>
    Public Section As Section.Section
    ''' <summary>
    ''' Drawing options exchanged with the caller. Load clones them into the control and FormClosing
    ''' clones them back, so toolbar changes reach this field only when the form closes, as a new
    ''' object.
    ''' </summary>
    Public Parameters As New DrawControl.Parameters

    ''' <summary>
    ''' When True, Load shows the real value only for the area and puts placeholder text in every
    ''' other value cell. It is read only in Load, so set it before showing.
    ''' </summary>
    Public isDemo As Boolean ' flag which specifies if the form is in demo mode

    ''' <summary>
    ''' One tooltip shared by both copy buttons, disposed together with the form.
    ''' </summary>
    Private copyToolTip As New ToolTip

    Private Sub Form_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        copyToolTip.Dispose()
    End Sub

    Private Sub InertiaDataResultsForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clones the control's copy, so the caller gets a snapshot that is no longer tied to the
        ' control after it is disposed.
        Me.Parameters = Control1.Parameters.Clone
    End Sub

    Private Sub InertiaDataResultsForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Works on a clone so that toggling options in this form does not change the caller's
        ' object while the form is open.
        Control1.Parameters = Me.Parameters.Clone
        ' Reads from the control's copy, so the toolbar checks match what will actually be drawn.
        LoadParametersToControls(Control1.Parameters)
        Control1.Section = Me.Section


        ' The axis names only label the rows. Values come from y/z-named fields: the horizontal
        ' axis name pairs with Iy and the vertical with Iz, so the labels follow the user's axes
        ' convention without changing the data.
        Dim HorAxis As String = Me.Section.UserViewOptions.AxesConvention.getHorAxisName
        Dim VerAxis As String = Me.Section.UserViewOptions.AxesConvention.getVerAxisName

        Dim r As Results.InertiaData = Me.Section.Results.InertiaResults

        ' loads datagridview
        ' 1) initializes values
        DataGridView1.Rows.Clear()
        ' Clearing both rows and columns makes every Load rebuild the grid from scratch instead of
        ' appending to an earlier layout.
        DataGridView1.Columns.Clear()
        DataGridView1.Columns.Add("Property", "Property")
        DataGridView1.Columns.Add("Value", "Value")
        DataGridView1.Columns.Add("Units", "Units")
        ' No column is sortable, so the fixed row order stays as listed. The value column fills
        ' the remaining width, while the name and units columns size to their content.
        DataGridView1.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView1.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DataGridView1.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DataGridView1.Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

        ' Values are stored as raw Doubles, and their display text is produced later in
        ' CellFormatting.
        DataGridView1.Rows.Add("Area", r.A, Me.Section.Units.Area_string)
        ' The demo branch keeps the same rows, order and units as the full branch, so both modes
        ' have the same layout.
        If isDemo Then
            DataGridView1.Rows.Add("Inertia moment about " + HorAxis, "Not in demo!", Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Inertia moment about " + VerAxis, "Not in demo!", Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Product of inertia", "Not in demo!", Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Polar inertia moment", "Not in demo!", Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Area moment about " + HorAxis, "Not in demo!", Me.Section.Units.FirstInertiaMoment_string)
            DataGridView1.Rows.Add("Area moment about " + VerAxis, "Not in demo!", Me.Section.Units.FirstInertiaMoment_string)
            DataGridView1.Rows.Add("Gyration radius about " + HorAxis, "Not in demo!", Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Gyration radius about " + VerAxis, "Not in demo!", Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Principal system angle", "Not in demo!", "deg")
            DataGridView1.Rows.Add("Section modulus at top", "Not in demo!", Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Section modulus at bottom", "Not in demo!", Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Section modulus at left", "Not in demo!", Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Section modulus at right", "Not in demo!", Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Centroid " + HorAxis + " coordinate", "Not in demo!", Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Centroid " + VerAxis + " coordinate", "Not in demo!", Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Principal inertia moment about " + HorAxis + "'", "Not in demo!", Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Principal inertia moment about " + VerAxis + "'", "Not in demo!", Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Plastic center " + HorAxis + " coordinate", "Not in demo!", Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Plastic center " + VerAxis + " coordinate", "Not in demo!", Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Plastic modulus about " + HorAxis, "Not in demo!", Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Plastic modulus about " + VerAxis, "Not in demo!", Me.Section.Units.SectionModuli_string)
        Else
            DataGridView1.Rows.Add("Inertia moment about " + HorAxis, r.Iy, Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Inertia moment about " + VerAxis, r.Iz, Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Product of inertia", r.Iyz, Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Polar inertia moment", r.Ip, Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Area moment about " + HorAxis, r.MomentOfArea_y, Me.Section.Units.FirstInertiaMoment_string)
            DataGridView1.Rows.Add("Area moment about " + VerAxis, r.MomentOfArea_z, Me.Section.Units.FirstInertiaMoment_string)
            DataGridView1.Rows.Add("Gyration radius about " + HorAxis, r.GyrationRadiusAboutY, Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Gyration radius about " + VerAxis, r.GyrationRadiusAboutZ, Me.Section.Units.Length_string)
            ' The angle is rounded before it is stored, for example 12.3456 becomes 12.35. It is
            ' still a Double, so CellFormatting formats it again for display.
            DataGridView1.Rows.Add("Principal system angle", Math.Round(r.PrincipalAngle, 2), "deg")
            DataGridView1.Rows.Add("Section modulus at top", r.Wy_up, Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Section modulus at bottom", r.Wy_down, Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Section modulus at left", r.Wz_left, Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Section modulus at right", r.Wz_right, Me.Section.Units.SectionModuli_string)
            ' Point results use x for the horizontal axis and y for the vertical axis, unlike the
            ' y/z naming of the inertia fields.
            DataGridView1.Rows.Add("Centroid " + HorAxis + " coordinate", r.Centroid.x, Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Centroid " + VerAxis + " coordinate", r.Centroid.y, Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Principal inertia moment about " + HorAxis + "'", r.Iy_principal, Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Principal inertia moment about " + VerAxis + "'", r.Iz_principal, Me.Section.Units.SecondInertiaMoment_string)
            DataGridView1.Rows.Add("Plastic center " + HorAxis + " coordinate", r.PlasticCenter.x, Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Plastic center " + VerAxis + " coordinate", r.PlasticCenter.y, Me.Section.Units.Length_string)
            DataGridView1.Rows.Add("Plastic modulus about " + HorAxis, r.Wply, Me.Section.Units.SectionModuli_string)
            DataGridView1.Rows.Add("Plastic modulus about " + VerAxis, r.Wplz, Me.Section.Units.SectionModuli_string)
        End If

        r = Nothing

        ' repaints the drawing
        Using g As System.Drawing.Graphics = Control1.CreateGraphics()
            ' Paints once with a temporary Graphics that Using disposes. Refresh then triggers a
            ' normal paint, and FullZoom fits the view with the same arguments as the zoom-fit
            ' toolbar button.
            Control1.Repaint(g)
        End Using

        ' redraw if the Control as already been drawn
        Control1.Refresh()

        ' zooms to original size
        Control1.FullZoom(True, False)
    End Sub

    ''' <summary>
    ''' Only cells holding a Double are reformatted through ConvertToString. Placeholder strings and
    ''' unit text pass through unchanged. Setting FormattingApplied tells the grid the returned text
    ''' is final.
    ''' </summary>
    Private Sub DataGridView1_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        If TypeOf e.Value Is Double Then
            If IsNumeric(e.Value) Then
                e.Value = ConvertToString(CDbl(e.Value))
                e.FormattingApplied = True
            Else
                e.FormattingApplied = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets each button's checked state from the parameters. ToolStrip4_ItemClicked toggles the
    ''' same six flags by Tag, so these two mappings must stay paired when buttons are added or
    ''' renamed.
    ''' </summary>
    Private Sub LoadParametersToControls(ByVal p As DrawControl.Parameters)
        With p
            ToolStripButton13.Checked = .DrawAxes
            ToolStripButton8.Checked = .DrawGrid
            ToolStripButton9.Checked = .DrawRuler
            ToolStripButton16.Checked = .showDimensionLines
            ToolStripButton1.Checked = .showLabels
            ToolStripButton51.Checked = .showReinforcementNumber
        End With
    End Sub

    ''' <summary>
    ''' Buttons are identified by their Tag string, not by control name. A clicked item whose Tag
    ''' matches no case changes nothing but still causes a refresh. All changes go to the control's
    ''' parameters and reach Me.Parameters only when the form closes.
    ''' </summary>
    Private Sub ToolStrip4_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip4.ItemClicked
        With Control1.Parameters
            Select Case e.ClickedItem.Tag
                Case "tsbAxes"
                    .DrawAxes = Not .DrawAxes
                Case "tsbGrid"
                    .DrawGrid = Not .DrawGrid
                Case "tsbRuler"
                    .DrawRuler = Not .DrawRuler
                Case "tsbDimLines"
                    .showDimensionLines = Not (.showDimensionLines)
                Case "tsbLabels"
                    .showLabels = Not (.showLabels)
                Case "tsbShowReinfNr"
                    .showReinforcementNumber = Not (.showReinforcementNumber)
            End Select

            Control1.Refresh()
        End With

    End Sub

    ''' <summary>
    ''' Pan and zoom-window are mode flags on the control that flip on each click, while zoom in,
    ''' zoom out and fit act immediately. Every click, matched or not, ends in a Refresh.
    ''' </summary>
    Private Sub ToolStrip2_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip2.ItemClicked
        Select Case e.ClickedItem.Tag
            Case "tsbPan"
                Control1.Flags.PanView = Not Control1.Flags.PanView
            Case "tsbZoomIn"
                Control1.ZoomIn()
            Case "tsbZoomOut"
                Control1.ZoomOut()
            Case "tsbZoomWindow"
                Control1.Flags.ZoomWindow = Not Control1.Flags.ZoomWindow
            Case "tsbZoomFit"
                Control1.FullZoom(True, False)
        End Select

        Control1.Refresh()

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' The False argument copies the current selection, while Button2 passes True to copy every
        ' value, as their tooltips describe.
        GeneralTools.Tools.CopyClipboard(DataGridView1, False)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        GeneralTools.Tools.CopyClipboard(DataGridView1, True)
    End Sub

    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView1.SelectionChanged
        ' Keeps the copy-selection button disabled whenever no cell is selected.
        Button6.Enabled = DataGridView1.SelectedCells.Count > 0
    End Sub

    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        If e.Control Then

            Select Case e.KeyCode

                Case Keys.C 'copy
                    ' Ctrl+C uses the same selection copy as Button6.
                    GeneralTools.Tools.CopyClipboard(DataGridView1, False)

                Case Keys.V 'paste

            End Select
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub Button6_MouseHover(sender As Object, e As EventArgs) Handles Button6.MouseHover
        copyToolTip.SetToolTip(CType(sender, Button), "Copy selected values")
    End Sub

    Private Sub Button2_MouseHover(sender As Object, e As EventArgs) Handles Button2.MouseHover
        copyToolTip.SetToolTip(CType(sender, Button), "Copy all values")
    End Sub

    Private Sub InertiaDataResultsForm_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        Me.HelpRequest()
        ' Cancelling the event stops the default help-button behaviour, the question-mark cursor
        ' mode, so the help file opens at once.
        e.Cancel = True
    End Sub

    Private Sub InertiaDataResultsForm_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' Reached through F1, so the keyboard and the title-bar button open the same topic.
        Me.HelpRequest()
    End Sub

    Private Sub HelpRequest()
        ' The compiled help file is expected in the application's startup folder and opens at this
        ' form's fixed topic page.
        Help.ShowHelp(Me, System.Windows.Forms.Application.StartupPath + "\CrossSectionAnalysisDesign.chm", HelpNavigator.Topic, "inertiadataform.htm")
    End Sub

End Class
