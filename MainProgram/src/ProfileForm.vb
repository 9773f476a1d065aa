Imports System.ComponentModel
Imports GeometricEntities
Imports Parameters
Imports StandardSections

''' <summary>
''' Picks a steel profile of the catalogue, a material and an insertion point. OK builds the
''' matching figure into Figure; the caller puts it into the section.
''' </summary>
Public Class ProfileForm
    Inherits Form

    ''' <summary>The catalogue types that have a figure.</summary>
    Private Shared ReadOnly Types As LibSection.SectionType() = {LibSection.SectionType.I, LibSection.SectionType.CHANNEL, LibSection.SectionType.T,
                                                                 LibSection.SectionType.ANGLE, LibSection.SectionType.BOX, LibSection.SectionType.PIPE}

    Private ReadOnly _Section As Section.Section
    Private ReadOnly Profiles As List(Of LibSection)
    Private ReadOnly TypeBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' The list holds the LibSection objects themselves and shows each one's LABEL, so SelectedItem
    ''' can be cast back in OkClick.
    ''' </summary>
    Private ReadOnly ProfileList As New ListBox With {.DisplayMember = "LABEL"}
    ''' <summary>
    ''' The box holds the material objects and shows their NameUI. OkClick and Preselect match
    ''' materials by that name.
    ''' </summary>
    Private ReadOnly MaterialBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "NameUI"}
    Private ReadOnly XBox As New TextBox With {.Text = "0"}
    Private ReadOnly YBox As New TextBox With {.Text = "0"}

    ''' <summary>The figure built on OK.</summary>
    Public Figure As IFigure

    Public Sub New(section As Section.Section, catalogue As String)
        _Section = section
        ' The whole catalogue is read once, when the dialog is built. FillProfiles later only
        ' filters this list by type.
        Dim loader As New PROLoader(catalogue)
        loader.Load()
        Profiles = loader.Sections

        Text = "Steel profile from catalogue"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(300, 390)
        Dim units = " [" & section.Units.Length_string & "]"
        ' The rows sit 30 pixels apart, with the profile list taking the space between Type and
        ' Material.
        AddRow("Type", TypeBox, 10)
        Controls.Add(New System.Windows.Forms.Label With {.Text = "Profile", .Location = New Point(10, 43), .AutoSize = True})
        ProfileList.SetBounds(100, 40, 190, 200)
        Controls.Add(ProfileList)
        AddRow("Material", MaterialBox, 250)
        AddRow(section.UserViewOptions.AxesConvention.getHorAxisName() & units, XBox, 280)
        AddRow(section.UserViewOptions.AxesConvention.getVerAxisName() & units, YBox, 310)
        Dim ok As New Button With {.Text = "OK", .Location = New Point(130, 350)}
        ' Only Cancel closes the dialog by itself. OK has no DialogResult, so OkClick can reject
        ' bad input and keep the dialog open.
        Dim cancel As New Button With {.Text = "Cancel", .Location = New Point(215, 350), .DialogResult = DialogResult.Cancel}
        AddHandler ok.Click, AddressOf OkClick
        Controls.AddRange({ok, cancel})
        AcceptButton = ok
        CancelButton = cancel

        ' The handler is attached before SelectedIndex is set to 0, so choosing the first type
        ' fills the profile list right away.
        AddHandler TypeBox.SelectedIndexChanged, AddressOf FillProfiles
        For Each t In Types
            TypeBox.Items.Add(t)
        Next
        For Each m In section.ParametersData.Materials.GetMaterialsNonReinforcement()
            MaterialBox.Items.Add(m)
        Next
        TypeBox.SelectedIndex = 0
        ' A section without non-reinforcement materials leaves the box empty, and OkClick then
        ' refuses to build a figure.
        If MaterialBox.Items.Count > 0 Then MaterialBox.SelectedIndex = 0
    End Sub

    Private Sub AddRow(caption As String, box As Control, top As Integer)
        Controls.Add(New System.Windows.Forms.Label With {.Text = caption, .Location = New Point(10, top + 3), .AutoSize = True})
        box.SetBounds(100, top, 190, box.Height)
        Controls.Add(box)
    End Sub

    Private Sub FillProfiles(sender As Object, e As EventArgs)
        ProfileList.Items.Clear()
        For Each p In Profiles
            ' Only profiles of the chosen type are listed, in catalogue order.
            If p.Type = CType(TypeBox.SelectedItem, LibSection.SectionType) Then ProfileList.Items.Add(p)
        Next
        If ProfileList.Items.Count > 0 Then ProfileList.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Shows the profile, material and insertion point of a figure made by this dialog.
    ''' </summary>
    Public Sub Preselect(fig As IFigure)
        ' Choosing a different type raises SelectedIndexChanged and refills ProfileList before the
        ' name match below. If the type is the same, the list already holds that type.
        TypeBox.SelectedItem = ProfileType(fig)
        For Each p As LibSection In ProfileList.Items
            ' The match uses the LABEL that CreateFigure stored in the figure's Name. With no
            ' match, the first profile stays selected.
            If p.LABEL = fig.Name Then ProfileList.SelectedItem = p
        Next
        If fig.MaterialIndexProperty >= 0 Then
            ' The stored index points into GetAllMaterials, but the box lists only
            ' non-reinforcement materials. The match therefore goes by NameUI, not by index.
            Dim name = _Section.ParametersData.Materials.GetAllMaterials()(fig.MaterialIndexProperty).NameUI
            For Each m As MaterialBaseClass In MaterialBox.Items
                If m.NameUI = name Then MaterialBox.SelectedItem = m
            Next
        End If
        ' ToString and the Double.TryParse in OkClick both use the current culture, so the shown
        ' point parses back to the same values.
        XBox.Text = fig.GlobalCardinalPoint.x.ToString()
        YBox.Text = fig.GlobalCardinalPoint.y.ToString()
    End Sub

    Private Sub OkClick(sender As Object, e As EventArgs)
        Dim x, y As Double
        If ProfileList.SelectedItem Is Nothing OrElse MaterialBox.SelectedItem Is Nothing OrElse
           Not Double.TryParse(XBox.Text, x) OrElse Not Double.TryParse(YBox.Text, y) Then
            MessageBox.Show(Me, "Choose a profile and a material, and give the insertion point as two numbers.", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' The index is looked up by NameUI in the full material list, the same list Preselect
        ' indexes into.
        Dim materialIndex = _Section.ParametersData.Materials.GetAllMaterials().FindIndexByProperty(
            TypeDescriptor.GetProperties(GetType(MaterialBaseClass))("NameUI"), CType(MaterialBox.SelectedItem, MaterialBaseClass).NameUI)
        Figure = CreateFigure(CType(ProfileList.SelectedItem, LibSection), _Section.Units.Length, materialIndex, x, y)
        DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' The figure of a catalogue profile (lengths in metres) in the given length units, with its
    ''' local origin at (x, y). Nothing for a type without a figure.
    ''' </summary>
    Public Shared Function CreateFigure(p As LibSection, units As UnitsEnums.Length, materialIndex As Integer, x As Double, y As Double) As IFigure
        ' Catalogue lengths are in metres and are converted to the section's length unit. For
        ' example, D = 0.3 m becomes 300 when the section uses millimetres.
        Dim m = Function(v As Double) UnitsConverter.ConvertLength(v, UnitsEnums.Length.m, units)
        Dim at As New Geometry.Point(x, y)
        Dim origin As New Geometry.Point(0, 0)
        Dim fig As IFigure
        Select Case p.Type
            Case LibSection.SectionType.I
                fig = New HPolygon(m(p.D), m(p.BF), m(p.TF), m(p.TW), m(p.R), at, origin, 0)
            Case LibSection.SectionType.CHANNEL
                fig = New UPolygon(m(p.D), m(p.BF), m(p.TF), m(p.TW), m(p.R), at, origin, 0)
            Case LibSection.SectionType.T
                fig = New TPolygon(m(p.D), m(p.BF), m(p.TF), m(p.TW), m(p.R), at, origin, 0)
            Case LibSection.SectionType.ANGLE
                fig = New LPolygon(m(p.D), m(p.B), m(p.T), m(p.R), at, origin, 0)
            Case LibSection.SectionType.BOX
                ' The box polygon takes the height, the width and the design thickness; the two
                ' zeros are passed as given.
                fig = New RHSPolygon(m(p.HT), m(p.B), m(p.TDES), 0, 0, at, origin, 0)
            Case LibSection.SectionType.PIPE
                fig = New CHSPolygon(m(p.OD), m(p.T), at, origin)
            Case Else
                ' A type outside the six cases returns Nothing before any property is set.
                Return Nothing
        End Select
        fig.MaterialIndexProperty = materialIndex
        fig.Name = p.LABEL
        ' A clone is stored, so the figure's cardinal point is not the same object as the point
        ' passed to its constructor.
        fig.GlobalCardinalPoint = at.Clone
        Return fig
    End Function

    ''' <summary>The catalogue type a figure stands for, 0 when it is no profile figure.</summary>
    Public Shared Function ProfileType(fig As IFigure) As LibSection.SectionType
        If TypeOf fig Is HPolygon Then Return LibSection.SectionType.I
        If TypeOf fig Is UPolygon Then Return LibSection.SectionType.CHANNEL
        If TypeOf fig Is TPolygon Then Return LibSection.SectionType.T
        If TypeOf fig Is LPolygon Then Return LibSection.SectionType.ANGLE
        If TypeOf fig Is RHSPolygon Then Return LibSection.SectionType.BOX
        If TypeOf fig Is CHSPolygon Then Return LibSection.SectionType.PIPE
        ' Callers test for 0 to tell profile figures from all other figures.
        Return 0
    End Function

End Class
