Imports Wave3DStokes

Module Program
    Sub Main(args As String())
        ' Expects depth d (m), period T (s) and height H (m).
        If args.Length < 3 Then
            Console.WriteLine("usage: dotnet run --project example -- d(m) T(s) H(m)")
            Return
        End If
        Dim d As Double = Double.Parse(args(0)), T As Double = Double.Parse(args(1)), H As Double = Double.Parse(args(2))
        Dim w As New Wave()

        w.Newton(d, T)
        Console.WriteLine("kd={0:F4} k={1:F4} L={2:F2} C={3:F3} Cg={4:F3}", w.kd, w.k, w.L, w.C, w.Cg)
        ' Newton3 reads the kd, k and C that Newton just set, so Newton must run first.
        w.Newton3(H, T, w.kd, w.k, w.C)
        Console.WriteLine("C3={0:F3} Cg3={1:F3} L3={2:F2} H3={3:F3}", w.C3, w.Cg3, w.L3, w.H3)
        For i As Integer = 0 To 4
            ' Samples x at quarter wavelengths, from 0 to L inclusive.
            Dim x As Double = w.L * i / 4
            ' The elevation is left in retZ rather than returned.
            w.GetZ(H, T, 0, x, 0, 0, 0, w.kd, w.k)
            Console.WriteLine("x={0:F1} z={1:F4}", x, w.retZ)
        Next
    End Sub
End Module
