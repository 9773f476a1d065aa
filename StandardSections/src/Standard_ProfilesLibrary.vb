' Reads a binary library of standard steel profiles into a list of section records and can order
' those records by name. PROLoader.Load opens the file and checks a fixed header. It then reads
' one fixed-size record per section, and a two-letter code in each record's name picks the
' SectionType that decides which dimension property each raw value fills. Lengths are scaled by
' the file's unit code, while areas and inertias are kept as read. Each filled LibSection is
' appended to the shared Sections list, which LibSectionComparer can sort by LABEL.
Imports Parameters
''' <summary>
''' Serializable holder for one profile's name, shape kind, dimensions and section properties; it
''' checks nothing, so any value, including zero or negative, is accepted.
''' </summary>
<Serializable()> Public Class LibSection
    ''' <summary>
    ''' Load sets this to mm on every section it adds; a LibSection built elsewhere keeps whatever
    ''' the caller assigns, or the enum's zero value.
    ''' </summary>
    Public units As Parameters.UnitsEnums.Length


    Private _LABEL As String
    Public Property LABEL As String
        Set(value As String)
            _LABEL = value
        End Set
        Get
            Return _LABEL
        End Get
    End Property

    ''' <summary>
    ''' Until assigned this holds 0, which is not a SectionType member, so a section whose code Load
    ''' does not recognise matches none of Load's type cases.
    ''' </summary>
    Private _Type As LibSection.SectionType

    Public Property Type As LibSection.SectionType
        Set(value As LibSection.SectionType)
            _Type = value
        End Set
        Get
            Return _Type
        End Get
    End Property

    Private _R As Double

    ''' <summary>
    ''' Load derives this from KDES instead of reading it: KDES minus T for angles, KDES minus TF
    ''' for I, channel and T shapes, and 0 otherwise.
    ''' </summary>
    Public Property R As Double
        Set(value As Double)
            _R = value
        End Set
        Get
            Return _R
        End Get
    End Property

    Private _A As Double

    Public Property A As Double
        Set(value As Double)
            _A = value
        End Set
        Get
            Return _A
        End Get
    End Property

    Private _D As Double

    Public Property D As Double
        Set(value As Double)
            _D = value
        End Set
        Get
            Return _D
        End Get
    End Property

    Private _HT As Double

    Public Property HT As Double
        Set(value As Double)
            _HT = value
        End Set
        Get
            Return _HT
        End Get
    End Property

    Private _OD As Double

    Public Property OD As Double
        Set(value As Double)
            _OD = value
        End Set
        Get
            Return _OD
        End Get
    End Property

    Private _BF As Double

    Public Property BF As Double
        Set(value As Double)
            _BF = value
        End Set
        Get
            Return _BF
        End Get
    End Property

    Private _B As Double

    Public Property B As Double
        Set(value As Double)
            _B = value
        End Set
        Get
            Return _B
        End Get
    End Property

    Private _ID As Double

    Public Property ID As Double
        Set(value As Double)
            _ID = value
        End Set
        Get
            Return _ID
        End Get
    End Property

    Private _TW As Double

    Public Property TW As Double
        Set(value As Double)
            _TW = value
        End Set
        Get
            Return _TW
        End Get
    End Property

    Private _TF As Double

    Public Property TF As Double
        Set(value As Double)
            _TF = value
        End Set
        Get
            Return _TF
        End Get
    End Property

    Private _T As Double

    Public Property T As Double
        Set(value As Double)
            _T = value
        End Set
        Get
            Return _T
        End Get
    End Property

    Private _TDES As Double

    Public Property TDES As Double
        Set(value As Double)
            _TDES = value
        End Set
        Get
            Return _TDES
        End Get
    End Property

    Private _DIS As Double

    Public Property DIS As Double
        Set(value As Double)
            _DIS = value
        End Set
        Get
            Return _DIS
        End Get
    End Property

    Private _KDES As Double

    Public Property KDES As Double
        Set(value As Double)
            _KDES = value
        End Set
        Get
            Return _KDES
        End Get
    End Property

    Private _X As Double

    Public Property X As Double
        Set(value As Double)
            _X = value
        End Set
        Get
            Return _X
        End Get
    End Property

    Private _Y As Double

    Public Property Y As Double
        Set(value As Double)
            _Y = value
        End Set
        Get
            Return _Y
        End Get
    End Property

    Private _IX As Double

    Public Property IX As Double
        Set(value As Double)
            _IX = value
        End Set
        Get
            Return _IX
        End Get
    End Property

    Private _ZX As Double

    Public Property ZX As Double
        Set(value As Double)
            _ZX = value
        End Set
        Get
            Return _ZX
        End Get
    End Property

    Private _ASX As Double

    Public Property ASX As Double
        Set(value As Double)
            _ASX = value
        End Set
        Get
            Return _ASX
        End Get
    End Property

    Private _IY As Double

    Public Property IY As Double
        Set(value As Double)
            _IY = value
        End Set
        Get
            Return _IY
        End Get
    End Property

    Private _ZY As Double

    Public Property ZY As Double
        Set(value As Double)
            _ZY = value
        End Set
        Get
            Return _ZY
        End Get
    End Property

    Private _ASY As Double

    Public Property ASY As Double
        Set(value As Double)
            _ASY = value
        End Set
        Get
            Return _ASY
        End Get
    End Property

    Private _J As Double

    Public Property J As Double
        Set(value As Double)
            _J = value
        End Set
        Get
            Return _J
        End Get
    End Property

    ''' <summary>
    ''' Numbering starts at 1, leaving 0 as the value of a LibSection whose type was never set.
    ''' </summary>
    Public Enum SectionType
        I = 1
        CHANNEL = 2
        T = 3
        ANGLE = 4
        DBLANGLE = 5
        BOX = 6
        PIPE = 7
        RECTANGULAR = 8
        CIRCLE = 9
        GENERAL = 10
        DBCHANNEL = 11
    End Enum
End Class

''' <summary>
''' Orders sections by LABEL by comparing character codes, so "HEB" sorts before "heb" and "IPE 100"
''' before "IPE 80"; it can be passed to List.Sort on Sections.
''' </summary>
Public Class LibSectionComparer
    Implements IComparer(Of LibSection)
    Public Function Compare(x As LibSection, y As LibSection) As Integer Implements IComparer(Of LibSection).Compare
        ' StrComp returns -1, 0 or 1; CompareMethod.Binary makes it case-sensitive and independent
        ' of culture.
        Return StrComp(x.LABEL, y.LABEL, CompareMethod.Binary)
    End Function
End Class

''' <summary>
''' Holds the library file path and the sections read from it; Sections starts empty and is filled
''' only by Load.
''' </summary>
<Serializable()> Public Class PROLoader
    ''' <summary>
    ''' Relative path, resolved against the process's current directory when Load opens it.
    ''' </summary>
    Public FileName As String = "Euro.Pro"
    Public Sections As List(Of LibSection) = New List(Of LibSection)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' In Visual Basic a Nothing string equals String.Empty, so both Nothing and "" keep the
    ''' default file name.
    ''' </summary>
    Public Sub New(pFileName As String)
        ' Set the file name
        If pFileName <> String.Empty Then Me.FileName = pFileName
    End Sub

    ''' <summary>
    ''' Appends to Sections without clearing it first, so a second call adds every section again;
    ''' sections added before an exception other than FileNotFoundException stay in the list.
    ''' </summary>
    Public Sub Load()
        ' With no file name nothing is read and Sections is left untouched.
        If Me.FileName = String.Empty Then Return
        ' Load Euro.PRO
        Dim buffer(40) As Char
        Dim version As Single
        Dim units As Single
        Dim count As Single
        Dim h As String
        Dim temp As Single

        '--------------------------------------------------------------
        '--------------------------------------------------------------
        Dim fs As System.IO.FileStream = Nothing
        Dim br As System.IO.BinaryReader = Nothing

        Try
            ' Opening the file is the step that can raise the FileNotFoundException caught below.
            fs = New System.IO.FileStream(Me.FileName, IO.FileMode.Open, IO.FileAccess.Read)
            br = New System.IO.BinaryReader(fs)

            '--------------------------------------------------------------
            '  Leggo il numero delle sezioni contenute nel file
            br.ReadChars(40)
            ' Header layout: a 40-character title skipped just above, then version, unit code and
            ' section count as 4-byte floats, then 68 skipped characters; with single-byte
            ' characters the header is 120 bytes.
            version = br.ReadSingle()
            units = br.ReadSingle()            ' 1=inch 2=foot 3=mm 4=cm 5=dm
            count = br.ReadSingle()            ' number of sections in the library
            br.ReadChars(68)                ' followed by the "err" string

            ' Only version 7 is accepted; the check runs after the whole header is read, and the
            ' exception is not caught here, so it reaches the caller.
            If version <> 7 Then
                Throw New Exception("Unsupported version of Euro.pro file")
            End If

            ' Each factor is the number of file units in one metre, so dividing a file length by
            ' it gives metres: 300 read from a millimetre file becomes 300 / 1000 = 0.3.
            Dim unitConversion As Double
            ' Convert.ToInt32 rounds the float code to the nearest integer, so 3.0 selects
            ' millimetres.
            Select Case Convert.ToInt32(units)
                Case 1 ' inches
                    unitConversion = 39.3700787
                Case 2 ' feet
                    unitConversion = 3.2808399
                Case 3 ' milimeters
                    unitConversion = 1000
                Case 4 ' cm
                    unitConversion = 100
                Case 5 ' dm
                    unitConversion = 10
                Case Else 'unknown
                    Throw New Exception("Unsupported units for Euro.pro file")
            End Select

            ' A count of 0 or less runs no iterations; a count larger than the records present
            ' ends in an EndOfStreamException, which is not caught.
            For i As Integer = 1 To Convert.ToInt32(count)
                Dim sec As New LibSection()

                'Carica una sezione della libreria
                Dim H_Str As String
                ' Each record is a 40-character name field followed by 20 four-byte floats, 120
                ' bytes with single-byte characters; every float below is read whether used or
                ' not, so the stream stays aligned on the next record.
                H_Str = New String(br.ReadChars(40))
                ' Characters 0 to 35 are the display name; the last four hold the shape code, and
                ' only its first two characters are tested.
                sec.LABEL = H_Str.Substring(0, 36).TrimEnd()
                Dim str As String = H_Str.Substring(H_Str.Length - 4, 4)

                ' Several codes share one type, e.g. "I ", "W " and "WW" all give I; an unknown
                ' code leaves Type at 0, so the dimension cases below store nothing, yet the
                ' section is still added.
                Select Case str.Substring(0, 2)
                    Case "I "
                        sec.Type = LibSection.SectionType.I
                    Case "W "
                        sec.Type = LibSection.SectionType.I
                    Case "WW"
                        sec.Type = LibSection.SectionType.I
                    Case "C "
                        sec.Type = LibSection.SectionType.CHANNEL
                    Case "T "
                        sec.Type = LibSection.SectionType.T
                    Case "TW"
                        sec.Type = LibSection.SectionType.T
                    Case "L "
                        sec.Type = LibSection.SectionType.ANGLE
                    Case "2L"
                        sec.Type = LibSection.SectionType.DBLANGLE
                    Case "B "
                        sec.Type = LibSection.SectionType.BOX
                    Case "P "
                        sec.Type = LibSection.SectionType.PIPE
                    Case "R "
                        sec.Type = LibSection.SectionType.RECTANGULAR
                    Case "CR"
                        sec.Type = LibSection.SectionType.CIRCLE
                    Case "G "
                        sec.Type = LibSection.SectionType.GENERAL
                    Case "SD"
                        sec.Type = LibSection.SectionType.GENERAL
                    Case "2C"
                        sec.Type = LibSection.SectionType.DBCHANNEL
                    Case Else

                End Select
                'MEMBERS FOR SECTION TABLE
                temp = br.ReadSingle()
                ' The first value is the overall size: depth D for open and double shapes, height
                ' HT for box, rectangular and general, outside diameter OD for pipe and circle.
                Select Case sec.Type
                    Case LibSection.SectionType.I, LibSection.SectionType.CHANNEL, LibSection.SectionType.T, LibSection.SectionType.ANGLE, LibSection.SectionType.DBLANGLE, LibSection.SectionType.DBCHANNEL
                        sec.D = temp / unitConversion
                    Case LibSection.SectionType.BOX, LibSection.SectionType.RECTANGULAR, LibSection.SectionType.GENERAL : sec.HT = temp / unitConversion
                    Case LibSection.SectionType.PIPE, LibSection.SectionType.CIRCLE : sec.OD = temp / unitConversion
                End Select
                ' The second value is the width: BF for flanged shapes, B for angles and
                ' rectangular closed shapes; pipe and circle ignore it.
                temp = br.ReadSingle()
                Select Case sec.Type
                    Case LibSection.SectionType.I, LibSection.SectionType.CHANNEL, LibSection.SectionType.T, LibSection.SectionType.DBCHANNEL
                        sec.BF = temp / unitConversion
                    Case LibSection.SectionType.ANGLE, LibSection.SectionType.DBLANGLE, LibSection.SectionType.BOX, LibSection.SectionType.RECTANGULAR, LibSection.SectionType.GENERAL
                        sec.B = temp / unitConversion
                End Select
                ' The third value, flange thickness, is kept only for flanged shapes.
                temp = br.ReadSingle()
                Select Case sec.Type
                    Case LibSection.SectionType.I, LibSection.SectionType.CHANNEL, LibSection.SectionType.T, LibSection.SectionType.DBCHANNEL
                        sec.TF = temp / unitConversion
                End Select
                ' The fourth value is a thickness whose meaning depends on the shape: web TW,
                ' plate T for angles and pipes, or design wall TDES for boxes.
                temp = br.ReadSingle()
                Select Case sec.Type
                    Case LibSection.SectionType.I, LibSection.SectionType.CHANNEL, LibSection.SectionType.T, LibSection.SectionType.DBCHANNEL
                        sec.TW = temp / unitConversion
                    Case LibSection.SectionType.ANGLE, LibSection.SectionType.DBLANGLE, LibSection.SectionType.PIPE
                        sec.T = temp / unitConversion
                    Case LibSection.SectionType.BOX
                        sec.TDES = temp / unitConversion
                End Select
                temp = br.ReadSingle()
                Select Case sec.Type
                    Case LibSection.SectionType.I, LibSection.SectionType.CHANNEL, LibSection.SectionType.T, LibSection.SectionType.ANGLE, LibSection.SectionType.DBLANGLE, LibSection.SectionType.DBCHANNEL
                        sec.KDES = temp / unitConversion
                End Select

                If sec.KDES = 0 Then
                    sec.R = 0
                ElseIf sec.Type = LibSection.SectionType.ANGLE Then
                    sec.R = sec.KDES - sec.T
                ElseIf sec.Type = LibSection.SectionType.CHANNEL Or sec.Type = LibSection.SectionType.I Or sec.Type = LibSection.SectionType.T Then
                    sec.R = sec.KDES - sec.TF
                End If

                ' These section properties are stored exactly as read, without the unit conversion
                ' applied to X, Y and DIS below.
                temp = br.ReadSingle() : sec.A = temp
                temp = br.ReadSingle() : sec.J = temp
                temp = br.ReadSingle() : sec.IX = temp
                temp = br.ReadSingle() : sec.IY = temp
                temp = br.ReadSingle() : sec.ASY = temp
                temp = br.ReadSingle() : sec.ASX = temp
                temp = br.ReadSingle() : sec.ZX = temp
                temp = br.ReadSingle() : sec.ZY = temp
                temp = br.ReadSingle() : sec.X = temp / unitConversion
                temp = br.ReadSingle() : sec.Y = temp / unitConversion
                ' Unused values are still read, to advance the stream.
                temp = br.ReadSingle()
                temp = br.ReadSingle() : sec.DIS = temp / unitConversion
                temp = br.ReadSingle()
                temp = br.ReadSingle()
                temp = br.ReadSingle()

                ' Set to mm for every section, whatever the file's unit code.
                sec.units = Parameters.UnitsEnums.Length.mm
                ' Records whose name ends with an asterisk are read but not added.
                If Not sec.LABEL.EndsWith("*") And Not sec.LABEL.EndsWith("*") Then
                    ' A fraction written as "/.5" becomes "/0.5".
                    If sec.LABEL.Contains("/.") Then sec.LABEL = sec.LABEL.Replace("/.", "/0.")
                    ' This must run before the TUBO replacement; otherwise "TUBO-D" would become
                    ' "RHS-D" instead of "CHS".
                    If sec.LABEL.Contains("TUBO-D") Then sec.LABEL = sec.LABEL.Replace("TUBO-D", "CHS")
                    If sec.LABEL.Contains("TUBO") Then sec.LABEL = sec.LABEL.Replace("TUBO", "RHS")
                    Me.Sections.Add(sec)
                End If

            Next
        Catch ex As System.IO.FileNotFoundException
            ' A missing file yields an empty list; any other exception propagates once the Finally
            ' block has run.
            Me.Sections.Clear()
        Finally
            ' Closing the BinaryReader also closes the FileStream it wraps.
            If br IsNot Nothing Then br.Close()

        End Try
    End Sub

End Class
