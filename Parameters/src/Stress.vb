''' <summary>
''' Describes a stress unit in one of two modes, selected by isCustom: a named unit from
''' nonCustomStressUnit, or a free pair of force and area units. setCustom and setNonCustom switch
''' the mode. getForceUnit and getAreaUnit resolve either mode to a force/area pair, so callers can
''' treat both the same way. SameTo compares only the fields of the active mode, and clone copies
''' every field, including the inactive ones.
''' </summary>
<Serializable>
Public Class Stress
    Public Enum nonCustomStressUnit
        Pa
        kPa
        MPa
        GPa
        psi
        ksi
    End Enum

    ''' <summary>
    ''' Read only while isCustom is True; setNonCustom leaves these values in place, so they come
    ''' back if the flag is set again directly.
    ''' </summary>
    Public forceUnit_custom As UnitsEnums.Force = UnitsEnums.Force.kN
    Public areaUnit_custom As UnitsEnums.Length2 = UnitsEnums.Length2.m2
    Public isCustom As Boolean = False
    Public nonCustomStress As nonCustomStressUnit = nonCustomStressUnit.kPa

    ''' <summary>
    ''' Sets both parts together before raising the flag; nonCustomStress is left as it was.
    ''' </summary>
    Public Sub setCustom(_forceUnit As UnitsEnums.Force, _areaUnit As UnitsEnums.Length2)
        forceUnit_custom = _forceUnit
        areaUnit_custom = _areaUnit
        isCustom = True
    End Sub

    Public Sub setNonCustom(_Unit As nonCustomStressUnit)
        nonCustomStress = _Unit
        isCustom = False
    End Sub

    ''' <summary>
    ''' In named mode, pairs each unit with the force of its force/area split; with getAreaUnit, GPa
    ''' gives kN over mm2 and MPa gives N over mm2.
    ''' </summary>
    Public ReadOnly Property getForceUnit As UnitsEnums.Force
        Get
            If isCustom Then
                Return forceUnit_custom
            Else
                Select Case nonCustomStress
                    Case nonCustomStressUnit.kPa,
                         nonCustomStressUnit.GPa

                        Return UnitsEnums.Force.kN
                    Case nonCustomStressUnit.MPa,
                         nonCustomStressUnit.Pa

                        Return UnitsEnums.Force.N
                    Case nonCustomStressUnit.ksi

                        Return UnitsEnums.Force.kip
                    Case nonCustomStressUnit.psi

                        Return UnitsEnums.Force.lb
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Must stay consistent with getForceUnit so that the pair reproduces the named unit; for
    ''' example, kPa resolves to kN over m2 and ksi to kip over in2.
    ''' </summary>
    Public ReadOnly Property getAreaUnit As UnitsEnums.Length2
        Get
            If isCustom Then
                Return areaUnit_custom
            Else
                Select Case nonCustomStress
                    Case nonCustomStressUnit.GPa,
                         nonCustomStressUnit.MPa

                        Return UnitsEnums.Length2.mm2
                    Case nonCustomStressUnit.kPa,
                         nonCustomStressUnit.Pa

                        Return UnitsEnums.Length2.m2
                    Case nonCustomStressUnit.psi,
                         nonCustomStressUnit.ksi

                        Return UnitsEnums.Length2.inches2
                End Select
            End If
        End Get
    End Property

    ''' <summary>
    ''' Mixed modes always give False, even when the units are equivalent; a custom N over mm2 does
    ''' not match named MPa.
    ''' </summary>
    Public Function SameTo(s_other As Stress)

        If (Me.isCustom And s_other.isCustom) AndAlso (Me.forceUnit_custom = s_other.forceUnit_custom And Me.areaUnit_custom = s_other.areaUnit_custom) Then Return True
        If (Not Me.isCustom And Not s_other.isCustom) AndAlso Me.nonCustomStress = s_other.nonCustomStress Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Copies all four fields, so the copy keeps the inactive values as well as the active ones.
    ''' </summary>
    Public Function clone()
        Dim clon As New Stress()
        clon.isCustom = Me.isCustom
        clon.areaUnit_custom = Me.areaUnit_custom
        clon.forceUnit_custom = Me.forceUnit_custom
        clon.nonCustomStress = Me.nonCustomStress
        Return clon
    End Function

End Class
