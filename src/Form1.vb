''' <summary>
''' Solves a one-sector growth model with a second production input, obar, by iterating policy
''' functions over a capital grid, then simulates and plots a path. Consumption starts as full
''' output and obar starts at 0.5. Both are updated from the Euler condition and the obar condition
''' until they stop changing, and the converged policies then drive a plotted 100-period simulation.
''' </summary>
Public Class Form1

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim lam As Single = 0.95
        Dim gam As Single = 0.33

        Dim t As Single
        Dim iter As Single
        Dim ss As Single

        Dim ky As Single
        Dim k As Single
        Dim knext As Single
        Dim kpos As Single
        Dim klow As Single
        Dim khigh As Single

        Dim c As Single

        Dim dum As Single

        Dim cobar As Single
        Dim salter As Single
        Dim iobar As Single

        Dim KGRID(100) As Single
        Dim CGRID(100) As Single
        Dim CPOLICY(100) As Single

        Dim obar(100) As Single
        Dim anew(100) As Single

        ss = 0.5 '% interested in steady st from 0 to 0.5

        ' ky solves gam*(k/ss)^(gam-1) = 1/lam - 1, so the grid step k spreads 100 points up to
        ' twice ky.
        ky = ss * (((1 / lam) - 1) / gam) ^ (1 / (gam - 1))
        k = 2 * ky / 100

        For t = 1 To 100
            KGRID(t) = t * k
            obar(t) = ss
        Next t

        For t = 1 To 100

            CPOLICY(t) = KGRID(t) ^ gam * obar(t) ^ (1 - gam)

        Next t

        For iter = 0 To 100

            ' Only points 10 to 90 are updated; the edge points keep their initial guesses as
            ' interpolation anchors.
            For t = 10 To 90

                ' CPOLICY starts at output, so on the first pass all output is consumed
                ' and knext equals KGRID(t).
                knext = KGRID(t) + KGRID(t) ^ gam * obar(t) ^ (1 - gam) - CPOLICY(t)

                ' kpos = 40.3 gives klow 40, khigh 41 and weight 0.3; kpos must stay below 100 so
                ' that khigh stays in the arrays.
                kpos = knext / k

                klow = Int(kpos)

                khigh = klow + 1

                c = CPOLICY(klow) + (kpos - klow) * (CPOLICY(khigh) - CPOLICY(klow))

                cobar = (obar(klow)) + (kpos - klow) * (obar(khigh) - obar(klow))

                salter = gam * (knext ^ (gam - 1)) * (cobar ^ (1 - gam))

                ' Euler step: next period's consumption divided by lam times one plus the return
                ' at knext.
                CGRID(t) = (c) / (lam * (1 + salter))

                iobar = (1 - gam) * (KGRID(t) ^ gam) * (obar(t) ^ (-gam))

                ' This makes CPOLICY equal (1 - anew) times the obar marginal product.
                anew(t) = 1 - CPOLICY(t) / iobar

            Next t

            dum = 0

            For t = 10 To 90

                dum = dum + ((CPOLICY(t) - CGRID(t)) ^ 2) + ((obar(t) - anew(t)) ^ 2)

            Next t

            For t = 10 To 90

                CPOLICY(t) = CGRID(t)

                obar(t) = anew(t)

            Next t

            ' Setting iter past 100 ends the loop early.
            If dum < 0.00001 Then

                iter = 1000

            End If

        Next iter

        Dim HK(100) As Single
        Dim HC(100) As Single
        Dim HR(100) As Single
        ' Simulates 100 periods from grid point 40 using the converged policies.
        HK(0) = KGRID(40)
        For iter = 0 To 99

            kpos = HK(iter) / k
            klow = Int(kpos)
            khigh = klow + 1
            c = CPOLICY(klow) + (kpos - klow) * (CPOLICY(khigh) - CPOLICY(klow))
            dum = obar(klow) + (kpos - klow) * (obar(khigh) - obar(klow))
            HR(iter) = dum
            HC(iter) = c
            HK(iter + 1) = HK(iter) + HK(iter) ^ gam * dum ^ (1 - gam) - HC(iter)

        Next iter

        Dim HRMIN As Single
        Dim HRMAX As Single
        HRMIN = HR(0)
        HRMAX = HR(0)
        For iter = 1 To 99

            If HR(iter) < HRMIN Then

                HRMIN = HR(iter)

            End If

            If HR(iter) > HRMAX Then

                HRMAX = HR(iter)

            End If

        Next iter

        Dim X1 As Single
        Dim X2 As Single
        Dim y1 As Single
        Dim y2 As Single
        Dim p As Graphics
        p = PictureBox1.CreateGraphics
        For iter = 0 To 98

            X1 = 3 * iter
            X2 = 3 * (iter + 1)

            ' HRMIN maps to y=100 and HRMAX to y=0, and x advances 3 pixels per period.
            y1 = 100 - 100 * (HR(iter) - HRMIN) / (HRMAX - HRMIN)
            y2 = 100 - 100 * (HR(iter + 1) - HRMIN) / (HRMAX - HRMIN)

            p.DrawLine(Pens.Red, X1, y1, X2, y2)

        Next iter
        p.DrawLine(Pens.Black, 0, 100, 300, 100)
        p.DrawLine(Pens.Black, 0, 0, 0, 200)
        p.Dispose()

    End Sub

End Class
