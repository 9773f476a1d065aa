Imports System.IO

''' <summary>
''' The program's main window: one drawing control showing the current section, with the menus
''' that start every job on it.
''' </summary>
Partial Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive the control's mouse, info and model-change
    ''' events.
    ''' </summary>
    Public WithEvents DrawingControl As New DrawControl.Control
    ''' <summary>
    ''' WithEvents moves the UserViewOptionsChanged subscription to each new section that SetSection
    ''' assigns here.
    ''' </summary>
    Private WithEvents _Section As Section.Section
    Private ReadOnly MainMenu As New MenuStrip
    Private ReadOnly StatusBar As New StatusStrip
    Private ReadOnly CoordinatesLabel As New ToolStripStatusLabel
    Private ReadOnly InfoLabel As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    Private ReadOnly StressStrainLabel As New ToolStripStatusLabel
    Private ReadOnly RecentMenu As New ToolStripMenuItem("Recent files")
    ''' <summary>
    ''' An empty string means the section has no file yet. UpdateTitle then shows "New section", and
    ''' SaveFile asks for a path.
    ''' </summary>
    Private currentFile As String = ""
    ''' <summary>
    ''' MarkChanged sets this flag, and SetSection and SaveFile clear it. ConfirmDrop reads it to
    ''' decide whether to ask before the section is dropped.
    ''' </summary>
    Private modelChanged As Boolean = False

    Public Sub New()
        Text = "Section Designer"
        Size = New Size(1100, 750)
        KeyPreview = True
        StatusBar.Items.AddRange({CoordinatesLabel, InfoLabel, StressStrainLabel})
        DrawingControl.Dock = DockStyle.Fill
        ' The Fill control is added first, so it sits at the front of the z-order and is docked
        ' last. It takes only the space left by the status bar and menu added after it.
        Controls.Add(DrawingControl)
        Controls.Add(StatusBar)
        Controls.Add(MainMenu)
        MainMenuStrip = MainMenu
        BuildMenus()
        DrawingControl.Parameters.showCameraImage = True
        DrawingControl.Parameters.highliteSelected = True
        ' New, Open and the first window all go through SetSection, so a fresh window starts as an
        ' unnamed, unchanged, empty section.
        SetSection(New Section.Section, "")
    End Sub

    ''' <summary>The section shown and edited in this window.</summary>
    Public ReadOnly Property Section As Section.Section
        Get
            Return _Section
        End Get
    End Property

    Private Function AddItem(parent As ToolStripMenuItem, text As String, handler As Action, Optional keys As Keys = Keys.None) As ToolStripMenuItem
        ' The handler is wrapped in a lambda so that any parameterless Action fits the item's
        ' click event. Keys.None leaves the item without a shortcut.
        Dim item As New ToolStripMenuItem(text, Nothing, Sub() handler()) With {.ShortcutKeys = keys}
        parent.DropDownItems.Add(item)
        Return item
    End Function

    ''' <summary>
    ''' Each call appends to the menu bar, so the order of AddMenu calls is the order the menus
    ''' appear in.
    ''' </summary>
    Private Function AddMenu(text As String) As ToolStripMenuItem
        Dim menu As New ToolStripMenuItem(text)
        MainMenu.Items.Add(menu)
        Return menu
    End Function

    Private Sub BuildMenus()
        Dim file = AddMenu("&File")
        AddItem(file, "&New", AddressOf NewFile, Keys.Control Or Keys.N)
        AddItem(file, "&Open...", AddressOf OpenFileDialog, Keys.Control Or Keys.O)
        AddItem(file, "&Save", Sub() SaveFile(False), Keys.Control Or Keys.S)
        AddItem(file, "Save &As...", Sub() SaveFile(True))
        ' RecentMenu is kept in a field so FillRecentMenu can rebuild its items later without
        ' searching the File menu.
        file.DropDownItems.Add(RecentMenu)
        AddItem(file, "E&xit", AddressOf Close)
        FillRecentMenu()

        Dim draw = AddMenu("&Draw")
        ' Every tool lambda captures this flags object and sets only its own flag. StartTool
        ' cancels whatever tool is running before the flag is set.
        Dim f = DrawingControl.Flags
        AddItem(draw, "Polygon by points", Sub() StartTool(Sub() f.InsertPolygon = True))
        AddItem(draw, "Rectangle by two corners", Sub() StartTool(Sub() f.InsertRectangle = True))
        AddItem(draw, "Rectangle by centre and sizes", Sub() StartTool(Sub() f.InsertRectangle2 = True))
        AddItem(draw, "Circle by centre and point", Sub() StartTool(Sub() f.InsertCircle = True))
        AddItem(draw, "Circle by centre and diameter", Sub() StartTool(Sub() f.InsertCircle2 = True))
        AddItem(draw, "Arc (sector / segment)", Sub() StartTool(Sub() f.InsertArc = True))
        AddItem(draw, "Double arc", Sub() StartTool(Sub() f.InsertDoubleArc = True))
        AddItem(draw, "Donut", Sub() StartTool(Sub() f.InsertDonought = True))
        AddItem(draw, "Inverted arc (fillet)", Sub() StartTool(Sub() f.InsertInvertedArc = True))
        AddItem(draw, "Inscribed polygon", Sub() StartTool(Sub() f.InsertInscribedPolygon = True))
        AddItem(draw, "Band along a polyline", Sub() StartTool(Sub() f.InsertSegmentFromPolyline = True))
        draw.DropDownItems.Add(New ToolStripSeparator)
        AddItem(draw, "Single bar", Sub() StartTool(Sub() f.InsertSingleReinforcementBar = True))
        AddItem(draw, "Bar line", Sub() StartTool(Sub() f.InsertReinforcementLine = True))
        AddItem(draw, "Bar circle", Sub() StartTool(Sub() f.InsertReinforcementCircle = True))
        AddItem(draw, "Bar rectangle", Sub() StartTool(Sub() f.InsertReinforcementRectangle = True))
        draw.DropDownItems.Add(New ToolStripSeparator)
        AddItem(draw, "Label", Sub() StartTool(Sub() f.InsertLabel = True))
        AddItem(draw, "Linear dimension line", Sub() StartTool(Sub() f.InsertCustomDimensionLine_Linear = True))
        AddItem(draw, "Radial dimension line", Sub() StartTool(Sub() f.InsertCustomDimensionLine_Radial = True))
        ' BuildProfileMenu appends the catalogue profile entry after the drawing tools.
        BuildProfileMenu(draw)

        Dim edit = AddMenu("&Edit")
        AddItem(edit, "Box select", Sub() StartTool(Sub() f.DrawBoxedSelection = True))
        AddItem(edit, "Select all", Sub() DrawingControl.SelectAll(), Keys.Control Or Keys.A)
        AddItem(edit, "Clear selection", Sub() DrawingControl.ClearSelection())
        ' Disabled while the model is locked, as in the control's own context menu.
        Dim lockedItems = {AddItem(edit, "Move", Sub() StartTool(Sub() f.MoveSelectedPols = True)),
            AddItem(edit, "Copy", Sub() StartTool(Sub() f.CopySelectedPols = True)),
            AddItem(edit, "Rotate", Sub() StartTool(Sub() f.RotateSelectedPols = True)),
            AddItem(edit, "Mirror", Sub() StartTool(Sub() f.MirrorSelectedPols = True)),
            AddItem(edit, "Replicate...", Sub() StartTool(Sub() f.ReplicatePolygons = True)),
            AddItem(edit, "Delete", Sub() DrawingControl.DeleteSelected(False))}
        ' The menu is built once, but the lock can change at any time. The enabled state is
        ' therefore worked out again each time the Edit menu opens.
        AddHandler edit.DropDownOpening, Sub() Array.ForEach(lockedItems, Sub(item) item.Enabled = Not _Section.modelIsLocked())
        AddToggle(edit, "Delete source after rotate or mirror", Function() DrawingControl.Parameters.DeletedSourceObjectsAfterMirrorReplicate, Sub(v) DrawingControl.Parameters.DeletedSourceObjectsAfterMirrorReplicate = v)
        AddItem(edit, "Properties", AddressOf ShowProperties)
        AddItem(edit, "Move dimension line", Sub() StartTool(Sub() f.ModifyDimLine = True))

        Dim view = AddMenu("&View")
        AddItem(view, "Zoom in", Sub() DrawingControl.ZoomIn())
        AddItem(view, "Zoom out", Sub() DrawingControl.ZoomOut())
        AddItem(view, "Zoom window", Sub() StartTool(Sub() f.ZoomWindow = True))
        AddItem(view, "Zoom extents", Sub() DrawingControl.FullZoom())
        AddItem(view, "Pan", Sub() StartTool(Sub() f.PanView = True))
        AddToggle(view, "Grid", Function() DrawingControl.Parameters.DrawGrid, Sub(v) DrawingControl.Parameters.DrawGrid = v)
        AddToggle(view, "Axes", Function() DrawingControl.Parameters.DrawAxes, Sub(v) DrawingControl.Parameters.DrawAxes = v)
        AddToggle(view, "Ruler", Function() DrawingControl.Parameters.DrawRuler, Sub(v) DrawingControl.Parameters.DrawRuler = v)
        AddToggle(view, "Snap to grid", Function() DrawingControl.Parameters.SnapToGrid, Sub(v) DrawingControl.Parameters.SnapToGrid = v)
        AddToggle(view, "Snap to nodes", Function() DrawingControl.Parameters.SnapToNodes, Sub(v) DrawingControl.Parameters.SnapToNodes = v)
        AddItem(view, "View options and units...", AddressOf EditViewOptionsAndUnits)

        BuildModelMenus()
        BuildAnalysisMenu()
    End Sub

    ''' <summary>
    ''' The check mark is read from the getter when the item is built. On click, the setter receives
    ''' the inverse of the current value, the mark is read back, and the drawing is redrawn so the
    ''' change shows at once.
    ''' </summary>
    Private Sub AddToggle(parent As ToolStripMenuItem, text As String, getter As Func(Of Boolean), setter As Action(Of Boolean))
        Dim item As New ToolStripMenuItem(text) With {.Checked = getter()}
        AddHandler item.Click, Sub()
                                   setter(Not getter())
                                   item.Checked = getter()
                                   DrawingControl.Refresh()
                               End Sub
        parent.DropDownItems.Add(item)
    End Sub

    ''' <summary>Ends any running tool, since the control's flags don't clear each other.</summary>
    Private Sub StartTool(setFlag As Action)
        If DrawingControl.ActionStarted Then DrawingControl.CancelAction()
        DrawingControl.Focus()
        ' The flag is set last, after any earlier action is cancelled and focus has moved from the
        ' menu to the drawing control.
        setFlag()
    End Sub

    ''' <summary>
    ''' Only the first selected figure in list order gets a properties dialog. With nothing
    ''' selected, nothing happens.
    ''' </summary>
    Private Sub ShowProperties()
        Dim figures = _Section.GeometricData.Figures
        For i = 0 To figures.Count - 1
            If figures(i).Selected Then
                DrawingControl.ShowPropertiesForPolygon(i)
                Return
            End If
        Next
    End Sub

#Region "Section and files"

    ''' <summary>
    ''' The control, file name and change flag are switched together, so the title, the drawing and
    ''' ConfirmDrop all refer to the new section. The new section's view options are copied before
    ''' zooming to extents.
    ''' </summary>
    Private Sub SetSection(s As Section.Section, path As String)
        _Section = s
        DrawingControl.Section = s
        ClearResultsView()
        currentFile = path
        modelChanged = False
        ' This must follow the assignment of _Section, since it reads the new section's view
        ' options.
        SyncViewOptions()
        DrawingControl.FullZoom()
        UpdateTitle()
    End Sub

    ''' <summary>The control reads these from its own VO, so they are copied on every change.</summary>
    Private Sub SyncViewOptions()
        ' The same distance goes into both grid fields, so the current grid spacing restarts at
        ' the section's setting on every change.
        DrawingControl.VO.grid_dist = _Section.UserViewOptions.GridDistance
        DrawingControl.VO.grid_dist_cur = _Section.UserViewOptions.GridDistance
        DrawingControl.VO.ReinforcementHelpLinesCover = _Section.UserViewOptions.ReinfLinesCover
        DrawingControl.Refresh()
    End Sub

    ''' <summary>
    ''' The section raises this when its view options are replaced, as EditViewOptionsAndUnits does
    ''' on OK.
    ''' </summary>
    Private Sub _Section_UserViewOptionsChanged() Handles _Section.UserViewOptionsChanged
        SyncViewOptions()
    End Sub

    Private Sub UpdateTitle()
        ' For example, a saved file named beam.sec with unsaved edits gives "Section Designer -
        ' beam.sec *".
        Text = "Section Designer - " & If(currentFile = "", "New section", Path.GetFileName(currentFile)) & If(modelChanged, " *", "")
    End Sub

    ''' <summary>
    ''' Direct calls after dialogs and the control's PossibleModelChange event both count as a
    ''' change; contents are not compared.
    ''' </summary>
    Private Sub MarkChanged() Handles DrawingControl.PossibleModelChange
        modelChanged = True
        UpdateTitle()
    End Sub

    ''' <summary>Asks to save a changed section; False when the user cancels.</summary>
    Private Function ConfirmDrop() As Boolean
        ' An unchanged section is dropped without asking.
        If Not modelChanged Then Return True
        ' Yes returns the save result, so cancelling the Save As dialog also keeps the section.
        ' Cancel or closing the box falls through to False.
        Select Case MessageBox.Show(Me, "Save the changes to the section?", Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            Case DialogResult.Yes
                Return SaveFile(False)
            Case DialogResult.No
                Return True
        End Select
        Return False
    End Function

    Private Sub NewFile()
        If ConfirmDrop() Then SetSection(New Section.Section, "")
    End Sub

    Private Sub OpenFileDialog()
        If Not ConfirmDrop() Then Return
        Using dlg As New OpenFileDialog With {.Filter = "Section files (*.sec)|*.sec|All files|*.*"}
            If dlg.ShowDialog(Me) = DialogResult.OK Then OpenFile(dlg.FileName)
        End Using
    End Sub

    ''' <summary>Loads a saved section into this window and its drawing control.</summary>
    Public Sub OpenFile(path As String)
        ' Load runs before SetSection is reached. If it throws, the current section, file name and
        ' recent list stay untouched, and only the message is shown.
        Try
            SetSection(Global.Section.Section.Load(path), path)
            AddRecent(path)
        Catch ex As Exception
            MessageBox.Show(Me, "The file could not be opened: " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Function SaveFile(saveAs As Boolean) As Boolean
        Dim path = currentFile
        ' Save As, or a section never saved, asks for a path. Cancelling returns False before
        ' anything is written, leaving currentFile and the change flag as they were.
        If saveAs OrElse path = "" Then
            Using dlg As New SaveFileDialog With {.Filter = "Section files (*.sec)|*.sec", .DefaultExt = "sec"}
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return False
                path = dlg.FileName
            End Using
        End If
        ' The file name and flag are updated only after Save returns. If Save throws, both keep
        ' their old values.
        _Section.Save(path)
        currentFile = path
        modelChanged = False
        AddRecent(path)
        UpdateTitle()
        Return True
    End Function

    Private Sub AddRecent(path As String)
        ' The setting may be Nothing before any file has been added, so an empty list is started.
        Dim recent = If(My.Settings.RecentFiles, New List(Of Global.Section.projectStruct))
        Dim entry As New Global.Section.projectStruct With {.Name = IO.Path.GetFileName(path), .path = path}
        ' Remove drops an entry equal to the new one, if one exists, so reopening a file moves it
        ' to the front instead of listing it twice.
        recent.Remove(entry)
        recent.Insert(0, entry)
        ' Each call grows the list by at most one entry, so removing index 10 is enough. With ten
        ' entries, an eleventh pushes out the oldest.
        If recent.Count > 10 Then recent.RemoveAt(10)
        My.Settings.RecentFiles = recent
        My.Settings.Save()
        FillRecentMenu()
    End Sub

    Private Sub FillRecentMenu()
        ' The menu is cleared and rebuilt from the settings each time, so it always mirrors the
        ' stored list.
        RecentMenu.DropDownItems.Clear()
        If My.Settings.RecentFiles Is Nothing Then Return
        For Each entry In My.Settings.RecentFiles
            ' The path is copied to a local inside the loop, so each item's lambda opens its own
            ' file.
            Dim p = entry.path
            ' OpenFile does not ask about unsaved changes, so ConfirmDrop runs first here, as in
            ' OpenFileDialog.
            AddItem(RecentMenu, entry.Name & "  (" & p & ")", Sub() If ConfirmDrop() Then OpenFile(p))
        Next
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ' Cancelling the save prompt, or the Save As dialog it can open, keeps the window open.
        If Not ConfirmDrop() Then e.Cancel = True
        MyBase.OnFormClosing(e)
    End Sub

    ''' <summary>
    ''' Edits the section's view options and units on copies; OK hands them back to the section,
    ''' whose change events the drawing follows.
    ''' </summary>
    Private Sub EditViewOptionsAndUnits()
        Dim vo = _Section.UserViewOptions.Clone
        Dim units = _Section.Units.Clone
        ' When the dialog closes without OK, the edited clones are simply dropped, and the section
        ' keeps its options and units.
        If Not EditInGrid("View options and units", {"View options", "Units"}, {vo, units}) Then Return
        _Section.UserViewOptions = vo
        _Section.Units = units
        MarkChanged()
        ' A change of units can change the size of the drawn numbers, so the view is zoomed to
        ' extents again.
        DrawingControl.FullZoom()
    End Sub

    ''' <summary>
    ''' Shows objects in a plain dialog, a property grid on a tab each; True on OK.
    ''' </summary>
    Private Function EditInGrid(title As String, names As String(), objects As Object()) As Boolean
        Using dlg As New Form With {.Text = title, .Size = New Size(450, 600), .StartPosition = FormStartPosition.CenterParent}
            Dim tabs As New TabControl With {.Dock = DockStyle.Fill}
            For i = 0 To objects.Length - 1
                Dim page As New TabPage(names(i))
                ' Each PropertyGrid writes straight into its object as the user edits. This is why
                ' EditViewOptionsAndUnits passes clones.
                page.Controls.Add(New PropertyGrid With {.Dock = DockStyle.Fill, .SelectedObject = objects(i)})
                tabs.TabPages.Add(page)
            Next
            ' Only OK carries a DialogResult. Closing the window any other way makes ShowDialog
            ' return Cancel, so this returns False.
            Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            dlg.Controls.Add(tabs)
            dlg.Controls.Add(ok)
            dlg.AcceptButton = ok
            Return dlg.ShowDialog(Me) = DialogResult.OK
        End Using
    End Function

#End Region

#Region "Status bar"

    ''' <summary>
    ''' The stress under the pointer comes with the paint, and only over a figure (the control's
    ''' own test), so it is cleared here where the pointer is off the section.
    ''' </summary>
    Private Sub DrawingControl_MouseCoordinates(x As Double, y As Double) Handles DrawingControl.MouseCoordinates
        ' HitTestPolygon gives a negative index when no figure is under the point. Only then is
        ' the stress text cleared; over a figure, the paint fills it.
        If _Section.GeometricData.HitTestPolygon(New Geometry.Point(x, y), True) < 0 Then StressStrainLabel.Text = ""
        ' Both coordinates use four significant digits. For example, x = 1234.5678 gives decimals
        ' = max(0, 4 - 1 - 3) = 0 and shows "1235".
        CoordinatesLabel.Text = String.Format("{0} = {1}   {2} = {3} [{4}]", _Section.UserViewOptions.AxesConvention.getHorAxisName(), NumberFormatter.Number.ConvertToString(x, 4),
                                              _Section.UserViewOptions.AxesConvention.getVerAxisName(), NumberFormatter.Number.ConvertToString(y, 4), _Section.Units.Length_string)
    End Sub

    Private Sub DrawingControl_ShowUserInfo(info As String) Handles DrawingControl.ShowUserInfo
        InfoLabel.Text = info
    End Sub

    Private Sub DrawingControl_CurrentPointStressStrain(stress As Double, strain As Double) Handles DrawingControl.CurrentPointStressStrain
        ' Stress carries the section's stress unit, while strain is shown without a unit, both
        ' with four significant digits.
        StressStrainLabel.Text = String.Format("stress = {0} [{1}]   strain = {2}", NumberFormatter.Number.ConvertToString(stress, 4), _Section.Units.Stress_string, NumberFormatter.Number.ConvertToString(strain, 4))
    End Sub

    Private Sub DrawingControl_InvalidPolygonInserted() Handles DrawingControl.InvalidPolygonInserted
        ' The insertion has already happened; this only reports the overlap in the info label.
        InfoLabel.Text = "The figure was inserted, but figures of the section overlap."
    End Sub

#End Region

End Class
