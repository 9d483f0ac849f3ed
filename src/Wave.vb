''' <summary>
''' Computes water-wave properties from depth, period and height. Newton solves the linear
''' dispersion relation for kd and stores wavelength L, phase speed C, group speed Cg and wavenumber
''' k in public fields. Newton3 and GetZ take kd and k as arguments and do not read those fields, so
''' callers must pass Newton's results in themselves. Newton3 fills the C3, Cg3, L3 and H3 fields
''' with (ka)² corrections, and GetZ puts a three-harmonic surface elevation into retZ.
''' </summary>
Public Class Wave
    Public kd, k, L, C, Cg As Double
    Public k3, L3, C3, Cg3, T3, H3 As Double
    Public d, H, T, ep As Double
    Public time As Double
    Public retZ As Double
    Public x As Double
    Public retPos As Point
    Public pt, Vector, Cpt As Point
    Public Ipos As Point

    Public Sub Newton(d As Double, T As Double)
        Dim twoPi As Double = 2 * Math.PI
        Const g As Double = 9.8

        Dim coth As Double

        Dim change As Double = 10
        Dim tolerance As Double = 0.00001

        Dim y As Double
        Dim z As Double
        Dim deepLimit As Integer = 100
        Dim k0d As Double

        ' k0d is k0·d built from the deep-water wavelength gT²/2π. For
        ' example, T=10 s and d=10 m give k0d≈0.403, kd≈0.681 and L≈92 m.
        k0d = twoPi * d / (g * T * T / twoPi)

        y = 0


        ' Above 100, tanh is 1 to double precision, so kd equals k0d without iterating.
        If k0d > deepLimit Then
            y = k0d
        ElseIf k0d < 1 Then
            ' In shallow water kd² is about k0d, so this is the starting guess.
            z = Math.Sqrt(k0d)

            ' change starts at 10 so the loop runs at least once. A depth of 0 makes kd NaN.
            Do While Math.Abs(change) > tolerance
                coth = Math.Cosh(z) / Math.Sinh(z)
                ' Newton step on z − k0d·coth z = 0.
                y = z - (z - k0d * coth) / (1 + k0d * (coth * coth - 1))
                ' The step is measured relative to z, so the stopping test is scale-free.
                change = 1 - y / z
                z = y
            Loop
        Else
            z = k0d

            Do While Math.Abs(change) > tolerance
                coth = Math.Cosh(z) / Math.Sinh(z)
                y = z - (z - k0d * coth) / (1 + k0d * (coth * coth - 1))
                change = 1 - y / z
                z = y
            Loop
        End If

        ' In the deep branch y was set straight to k0d and no iteration ran.
        kd = y

        L = twoPi * d / kd
        ' This is L/T, the phase speed.
        C = twoPi * d / T / kd
        Dim s2kd = Math.Sinh(2 * kd)
        ' The factor (1+2kd/sinh 2kd)/2 goes from 1 in shallow water to 1/2 in deep water, so Cg
        ' ranges from C down to C/2.
        Cg = C / 2 * (1 + 2 * kd / s2kd)
        k = kd / d
    End Sub

    Sub Newton3(H As Double, T As Double, kd As Double, k As Double, c0 As Double)
        Dim s2kd As Double = Math.Sinh(2 * kd)
        Dim cosh4kd As Double = Math.Cosh(4 * kd)
        Dim cosh As Double = Math.Cosh(kd)
        Dim sinh As Double = Math.Sinh(kd)
        Dim tanh As Double = Math.Tanh(kd)

        Dim twoPi As Double = 2 * Math.PI
        Dim a As Double = H / 2


        Dim m1 As Double = (1 + 2 * kd / s2kd)
        Dim m2 As Double = (5 * (8 * (cosh ^ 4) - 8 * (cosh ^ 2) + 9))
        Dim m3 As Double = (6 * kd / s2kd) * ((8 * (cosh ^ 4)) + 16 * (cosh ^ 2) - 3)

        ' This is the linear speed √(g·tanh kd/k), with the term under the root multiplied by
        ' 1+(ka)²(cosh 4kd+8)/(8 sinh⁴kd).
        C3 = Math.Sqrt((1 + ((k * a) ^ 2) * (cosh4kd + 8) / 8 / (sinh ^ 4)) * 9.8 / k * tanh)

        ' The correction scales the caller's c0, not C3.
        Cg3 = c0 / 2 * (m1 + ((k * a) ^ 2) / 32 / (sinh ^ 4) * (m2 - m3))
        k3 = k
        L3 = 9.81 * T * T / twoPi * tanh * (1 + ((k * a) ^ 2) * (cosh4kd + 8) / 8 / (sinh ^ 4))
        H3 = H * (1 + ((a) ^ 2) * (k ^ 2) * 3 / 16 * (8 * (cosh ^ 6) + 1) / (sinh ^ 6))
    End Sub

    Sub GetZ(H As Double, T As Double, time As Double, x As Integer, y As Integer, omega As Double, phase As Double, kd As Double, k As Double)
        Dim a As Double = H / 2
        Dim ky As Double = k * y
        Dim kx As Double = k * x
        Dim sigmaT As Double = 2 * Math.PI / T * time

        ' The wave travels at angle omega, in radians, from the x axis.
        Dim theta As Double = kx * Math.Cos(omega) + ky * Math.Sin(omega) - sigmaT + phase
        Dim barA As Double = 1
        Dim barB As Double = k * a / 2
        Dim barC As Double = ((k * a / 2) ^ 2)
        Dim eta As Double = 0

        Dim sinh As Double = Math.Sinh(kd)
        Dim cosh As Double = Math.Cosh(kd)
        Dim cosh2 As Double = Math.Cosh(2 * kd)
        Dim m1 As Double = 1
        Dim m2 As Double = cosh * (cosh2 + 2) / 2 / (sinh ^ 3)
        Dim m3 As Double = 3 / 16 * (8 * (cosh ^ 6) + 1) / (sinh ^ 6)

        ' The three harmonics have amplitudes a, a·(ka/2)·m2 and a·(ka/2)²·m3. A kd of 0 divides
        ' by sinh 0.
        eta += a * barA * m1 * Math.Cos(theta)
        eta += a * barB * m2 * Math.Cos(2 * theta)
        eta += a * barC * m3 * Math.Cos(3 * theta)

        ' The result is returned only through retZ.
        retZ = eta
    End Sub

    Public Sub New()

    End Sub
End Class
