Imports System.ComponentModel

''' <summary>
''' Panel whose radio buttons show and set one property (ValueMember) of DataSource. Each radio
''' button's Tag holds the value it stands for (an enum value, or its number or name as text).
''' While stopListening is True, checking a button does not write to DataSource.
''' </summary>
Public Class RadioPanel
    Inherits Panel

    Private _dataSource As Object
    Private _updating As Boolean

    Public Property ValueMember As String = ""

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property stopListening As Boolean

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property DataSource As Object
        Get
            Return _dataSource
        End Get
        Set(value As Object)
            Dim oldSource = TryCast(_dataSource, INotifyPropertyChanged)
            If oldSource IsNot Nothing Then RemoveHandler oldSource.PropertyChanged, AddressOf DataSource_PropertyChanged
            _dataSource = value
            Dim newSource = TryCast(_dataSource, INotifyPropertyChanged)
            If newSource IsNot Nothing Then AddHandler newSource.PropertyChanged, AddressOf DataSource_PropertyChanged
            ShowValue()
        End Set
    End Property

    Private ReadOnly Property ValueProperty As PropertyDescriptor
        Get
            If _dataSource Is Nothing OrElse String.IsNullOrEmpty(ValueMember) Then Return Nothing
            Return TypeDescriptor.GetProperties(_dataSource)(ValueMember)
        End Get
    End Property

    ''' <summary>
    ''' Value a radio button's Tag stands for, as a value of the property's type.
    ''' </summary>
    Private Shared Function TagValue(tag As Object, valueType As Type) As Object
        If tag Is Nothing Then Return Nothing
        If valueType.IsEnum Then
            Dim number As Integer
            If TypeOf tag Is String AndAlso Not Integer.TryParse(CStr(tag), number) Then Return [Enum].Parse(valueType, CStr(tag), True)
            If TypeOf tag Is String Then Return [Enum].ToObject(valueType, number)
            Return [Enum].ToObject(valueType, tag)
        End If
        Return Convert.ChangeType(tag, valueType)
    End Function

    ''' <summary>
    ''' Checks the radio button whose Tag matches the property's current value.
    ''' </summary>
    Private Sub ShowValue()
        Dim prop = ValueProperty
        If prop Is Nothing Then Return
        Dim value As Object = prop.GetValue(_dataSource)
        _updating = True
        Try
            For Each rb As RadioButton In Controls.OfType(Of RadioButton)()
                rb.Checked = Object.Equals(TagValue(rb.Tag, prop.PropertyType), value)
            Next
        Finally
            _updating = False
        End Try
    End Sub

    Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
        MyBase.OnControlAdded(e)
        Dim rb = TryCast(e.Control, RadioButton)
        If rb IsNot Nothing Then AddHandler rb.CheckedChanged, AddressOf RadioButton_CheckedChanged
    End Sub

    Protected Overrides Sub OnControlRemoved(e As ControlEventArgs)
        MyBase.OnControlRemoved(e)
        Dim rb = TryCast(e.Control, RadioButton)
        If rb IsNot Nothing Then RemoveHandler rb.CheckedChanged, AddressOf RadioButton_CheckedChanged
    End Sub

    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs)
        Dim rb = DirectCast(sender, RadioButton)
        If Not rb.Checked OrElse _updating OrElse stopListening Then Return
        Dim prop = ValueProperty
        If prop Is Nothing Then Return
        prop.SetValue(_dataSource, TagValue(rb.Tag, prop.PropertyType))
    End Sub

    Private Sub DataSource_PropertyChanged(sender As Object, e As PropertyChangedEventArgs)
        If String.IsNullOrEmpty(e.PropertyName) OrElse e.PropertyName = ValueMember Then ShowValue()
    End Sub

End Class
