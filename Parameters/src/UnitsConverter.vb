''' <summary>
''' Converts scalar values between units by routing each one through a single base unit per
''' quantity: a fromFactor takes the value into the base unit, a toFactor takes it out, and the
''' result is their product times the value. Angle, length, area, volume, fourth-power length and
''' force each have their own method; moment, curvature and stress build on these by combining
''' factors obtained by converting 1. Every method is shared and keeps no state, so calls may come
''' in any order.
''' </summary>
Public Class UnitsConverter

    Public Shared Function ConvertAngle(ByVal val As Double, ByVal fromUnits As UnitsEnums.Angle, ByVal toUnits As UnitsEnums.Angle) As Double
        ' The base unit is degrees: π from rad to degrees is (180 / π) · 1 · π = 180, and 90 from
        ' degrees to rad is 1 · (π / 180) · 90 ≈ 1.5708.
        If fromUnits = toUnits Then Return val

        ' A unit not matched by a Case leaves its factor at the Double default of 0, making the
        ' result 0; the same holds in the other single-quantity methods.
        Dim fromFactor As Double, toFactor As Double

        Select Case fromUnits
            Case UnitsEnums.Angle.rad
                fromFactor = 180 / Math.PI
            Case UnitsEnums.Angle.degrees
                fromFactor = 1.0
        End Select

        Select Case toUnits
            Case UnitsEnums.Angle.rad
                toFactor = Math.PI / 180
            Case UnitsEnums.Angle.degrees
                toFactor = 1.0
        End Select

        Return fromFactor * toFactor * val
    End Function

    Public Shared Function ConvertLength(ByVal val As Double, ByVal fromUnits As UnitsEnums.Length, ByVal toUnits As UnitsEnums.Length) As Double
        If fromUnits = toUnits Then Return val

        Dim fromFactor As Double, toFactor As Double

        ' Metres are the base length: 5 ft to cm is 0.3048 · 100 · 5 = 152.4.
        Select Case fromUnits
            Case UnitsEnums.Length.cm
                fromFactor = 0.01
            Case UnitsEnums.Length.ft
                fromFactor = 0.3048
            Case UnitsEnums.Length.inches
                fromFactor = 0.0254
            Case UnitsEnums.Length.m
                fromFactor = 1.0
            Case UnitsEnums.Length.mm
                fromFactor = 0.001
        End Select

        Select Case toUnits
            Case UnitsEnums.Length.cm
                toFactor = 100
            Case UnitsEnums.Length.ft
                toFactor = 3.280839895013123
            Case UnitsEnums.Length.inches
                toFactor = 39.37007874015748
            Case UnitsEnums.Length.m
                toFactor = 1.0
            Case UnitsEnums.Length.mm
                toFactor = 1000
        End Select

        Return fromFactor * toFactor * val
    End Function

    Public Shared Function ConvertLength2(ByVal val As Double, ByVal fromUnits As UnitsEnums.Length2, ByVal toUnits As UnitsEnums.Length2) As Double
        If fromUnits = toUnits Then Return val

        Dim fromFactor As Double, toFactor As Double

        ' Square metres are the base, and each from factor is the square of the matching length
        ' factor, for example 0.0254² = 0.00064516 for square inches, so 10 inches2 to cm2 is
        ' 0.00064516 · 10000 · 10 = 64.516.
        Select Case fromUnits
            Case UnitsEnums.Length2.cm2
                fromFactor = 0.0001
            Case UnitsEnums.Length2.ft2
                fromFactor = 0.09290304
            Case UnitsEnums.Length2.inches2
                fromFactor = 0.00064516
            Case UnitsEnums.Length2.m2
                fromFactor = 1.0
            Case UnitsEnums.Length2.mm2
                fromFactor = 0.000001
        End Select

        Select Case toUnits
            Case UnitsEnums.Length2.cm2
                toFactor = 10000
            Case UnitsEnums.Length2.ft2
                toFactor = 10.763910416709722
            Case UnitsEnums.Length2.inches2
                toFactor = 1550.0031000062002
            Case UnitsEnums.Length2.m2
                toFactor = 1.0
            Case UnitsEnums.Length2.mm2
                toFactor = 1000000
        End Select

        Return fromFactor * toFactor * val
    End Function

    Public Shared Function ConvertLength3(ByVal val As Double, ByVal fromUnits As UnitsEnums.Length3, ByVal toUnits As UnitsEnums.Length3) As Double
        ' Returning early keeps equal-unit results exact, since rounded factor pairs such as
        ' 1.0000000000000002E-06 and 999999.9999999999 for cm3 are not guaranteed to multiply to
        ' exactly 1.
        If fromUnits = toUnits Then Return val

        Dim fromFactor As Double, toFactor As Double

        ' Cubic metres are the base, with factors the cubes of the length factors, so 1 ft3 is
        ' 0.3048³ ≈ 0.0283 m3.
        Select Case fromUnits
            Case UnitsEnums.Length3.cm3
                fromFactor = 1.0000000000000002E-06
            Case UnitsEnums.Length3.ft3
                fromFactor = 0.028316846592000004
            Case UnitsEnums.Length3.inches3
                fromFactor = 1.6387064E-05
            Case UnitsEnums.Length3.m3
                fromFactor = 1.0
            Case UnitsEnums.Length3.mm3
                fromFactor = 1.0E-09
        End Select

        Select Case toUnits
            Case UnitsEnums.Length3.cm3
                toFactor = 999999.9999999999
            Case UnitsEnums.Length3.ft3
                toFactor = 35.314666721488585
            Case UnitsEnums.Length3.inches3
                toFactor = 61023.74409473229
            Case UnitsEnums.Length3.m3
                toFactor = 1.0
            Case UnitsEnums.Length3.mm3
                toFactor = 999999999.9999999
        End Select

        Return fromFactor * toFactor * val
    End Function

    Public Shared Function ConvertLength4(ByVal val As Double, ByVal fromUnits As UnitsEnums.Length4, ByVal toUnits As UnitsEnums.Length4) As Double
        If fromUnits = toUnits Then Return val

        Dim fromFactor As Double, toFactor As Double

        ' Factors are fourth powers of the length factors with metres to the fourth as the base; 1
        ' cm4 to mm4 is 1E-08 · 1E+12 ≈ 10000.
        Select Case fromUnits
            Case UnitsEnums.Length4.cm4
                fromFactor = 1.0E-08
            Case UnitsEnums.Length4.ft4
                fromFactor = 0.008630974841241602
            Case UnitsEnums.Length4.inches4
                fromFactor = 4.162314255999999E-07
            Case UnitsEnums.Length4.m4
                fromFactor = 1.0
            Case UnitsEnums.Length4.mm4
                fromFactor = 1.0000000000000002E-12
        End Select

        Select Case toUnits
            Case UnitsEnums.Length4.cm4
                toFactor = 100000000.0
            Case UnitsEnums.Length4.ft4
                toFactor = 115.86176745895204
            Case UnitsEnums.Length4.inches4
                toFactor = 2402509.6100288304
            Case UnitsEnums.Length4.m4
                toFactor = 1.0
            Case UnitsEnums.Length4.mm4
                toFactor = 999999999999.9999
        End Select

        Return fromFactor * toFactor * val
    End Function

    Public Shared Function ConvertForce(ByVal val As Double, ByVal fromUnits As UnitsEnums.Force, ByVal toUnits As UnitsEnums.Force) As Double 'kgf, kip, kN, lb, N, Tonf
        If fromUnits = toUnits Then Return val

        Dim fromFactor As Double, toFactor As Double

        ' Kilonewtons are the base force: 2 kip to N is 4.4482216 · 1000 · 2 ≈ 8896.44.
        Select Case fromUnits
            Case UnitsEnums.Force.kgf
                fromFactor = 0.00980665
            Case UnitsEnums.Force.kip
                fromFactor = 4.448221599999244
            Case UnitsEnums.Force.kN
                fromFactor = 1.0
            Case UnitsEnums.Force.lb
                fromFactor = 0.004448221599999244
            Case UnitsEnums.Force.N
                fromFactor = 0.001
            Case UnitsEnums.Force.Tonf
                fromFactor = 9.80665
        End Select

        Select Case toUnits
            Case UnitsEnums.Force.kgf
                toFactor = 101.97162129779282
            Case UnitsEnums.Force.kip
                toFactor = 0.224808943871
            Case UnitsEnums.Force.kN
                toFactor = 1.0
            Case UnitsEnums.Force.lb
                toFactor = 224.80894387100003
            Case UnitsEnums.Force.N
                toFactor = 1000
            Case UnitsEnums.Force.Tonf
                toFactor = 0.10197162129779283
        End Select

        Return fromFactor * toFactor * val
    End Function

    Public Shared Function ConvertMoment(ByVal val As Double, ByVal fromUnits_Force As UnitsEnums.Force, ByVal fromUnits_Length As UnitsEnums.Length, ByVal toUnits_Force As UnitsEnums.Force, ByVal toUnits_Length As UnitsEnums.Length) As Double
        ' A moment's factor is the product of one force factor and one length factor: kN·m to N·mm
        ' gives 1000 · 1000, so 3 kN·m becomes 3,000,000 N·mm. Each helper returns exactly 1 when
        ' its units match.
        Dim K1 As Double = ConvertForce(1, fromUnits_Force, toUnits_Force)
        Dim K2 As Double = ConvertLength(1, fromUnits_Length, toUnits_Length)
        Return val * K1 * K2
    End Function

    Public Shared Function ConvertCurvature(ByVal val As Double, ByVal fromUnits_Length As UnitsEnums.Length, ByVal toUnits_Length As UnitsEnums.Length) As Double
        ' Curvature is per unit length, so the length factor is inverted: 2 per m to per mm is 2 ·
        ' (1 / 1000) = 0.002.
        Return val * (1 / ConvertLength(1, fromUnits_Length, toUnits_Length))
    End Function

    Public Shared Function ConvertStress(ByVal val As Double, ByVal fromUnits As Stress, ByVal toUnits As Stress) As Double 'Pa e fratelli

        ' SameTo on the Stress objects decides the shortcut; otherwise the force and area parts
        ' are converted separately.
        If fromUnits.SameTo(toUnits) Then Return val

        Dim K1 = ConvertForce(1, fromUnits.getForceUnit, toUnits.getForceUnit)
        ' The force factor multiplies and the area factor divides: 1000 kN/m2 to N/mm2 is 1000 ·
        ' 1000 / 1000000 = 1.
        Dim K2 = ConvertLength2(1, fromUnits.getAreaUnit, toUnits.getAreaUnit)

        'stress units are always are F/L^2 here !
        Return val * K1 / K2

    End Function

End Class
