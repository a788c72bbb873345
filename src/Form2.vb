''' <summary>
''' Traces two red ellipses with one-degree straight segments whenever the picture box repaints,
''' using the same centre and rotation angle but different axes; the button closes the form.
''' </summary>
Public Class Form2

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        '   (x{cosθ・cosα - yr・ sinθ・sinα) + m,
        '   (x{cosθ・sinα + yr・ sinθ・cosα) + n)
        Dim g As Graphics = e.Graphics
        Dim px As Integer, py As Integer, qx As Integer, qy As Integer
        Dim j As Integer
        Dim r As Integer = 50   '半径
        Dim yr As Integer = 40   '楕円の係数
        Dim m As Integer = 100   '中心の座標
        Dim n As Integer = 80
        Dim k As Integer = 60   '角度
        Dim alph As Double, thta As Double
        Dim pn As New Pen(Color.Red, 3)
        ' The rotation is k/80·π radians, so k = 60 gives 0.75π (135°).
        alph = k / 80 * Math.PI
        ' At θ = 0 the point reduces to (r·cosα + m, r·sinα + n); for r = 50 this is Fix(64.6),
        ' Fix(115.4) = (64, 115).
        px = Fix(r * Math.Cos(0) * Math.Cos(alph) - yr * Math.Sin(0) * Math.Sin(alph) + m)
        py = Fix(r * Math.Cos(0) * Math.Sin(alph) + yr * Math.Sin(0) * Math.Cos(alph) + n)
        For j = 0 To 359
            thta = j / 180 * Math.PI
            qx = Fix(r * Math.Cos(thta) * Math.Cos(alph) - yr * Math.Sin(thta) * Math.Sin(alph) + m)
            qy = Fix(r * Math.Cos(thta) * Math.Sin(alph) + yr * Math.Sin(thta) * Math.Cos(alph) + n)
            g.DrawLine(pn, px, py, qx, qy)
            ' Carrying the end point forward chains each segment onto the previous one.
            px = qx
            py = qy
        Next
        ' The start point is recomputed so the larger ellipse does not join the end of the first.
        r = 70 : yr = 55
        px = Fix(r * Math.Cos(0) * Math.Cos(alph) - yr * Math.Sin(0) * Math.Sin(alph) + m)
        py = Fix(r * Math.Cos(0) * Math.Sin(alph) + yr * Math.Sin(0) * Math.Cos(alph) + n)
        For j = 0 To 359
            thta = j / 180 * Math.PI
            qx = Fix(r * Math.Cos(thta) * Math.Cos(alph) - yr * Math.Sin(thta) * Math.Sin(alph) + m)
            qy = Fix(r * Math.Cos(thta) * Math.Sin(alph) + yr * Math.Sin(thta) * Math.Cos(alph) + n)
            g.DrawLine(pn, px, py, qx, qy)
            px = qx
            py = qy
        Next
        pn.Dispose()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
