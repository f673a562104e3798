''' <summary>
''' The report's values against closed-form answers, through the paths the solver takes: loads,
''' prescribed displacements (fix1), plane strain, shear, and several materials.
''' </summary>
Public Class ReportTests

    <Fact>
    Sub PrescribedDisplacementAndPlaneStrain_GiveTheExactStrip()
        ' The strip of the patch test (L = 4, H = 2, E = 1000, ν = 0.25).
        Using Analysed("prescribed.dat")
            For Each r In ElementStresses()
                Near(1000 * 0.02 / 4, r(1))
            Next
            Near(0.02, Displacement(6)(0))
        End Using
        Using Analysed("planestrain.dat")
            Near(10 * 4 * (1 - 0.25 ^ 2) / (1000 * 2), Displacement(3)(0))
            Near(10 * 4 * (1 - 0.25 ^ 2) / (1000 * 2), Displacement(6)(0))
        End Using
    End Sub

    <Fact>
    Sub PureShear_ReportsTheFullShearStressAndItsMises()
        ' Every node is moved to u = 0.01·y: G = 400, so τxy = 4.
        Using Analysed("shear.dat")
            For Each r In ElementStresses()
                Near(0, r(1), 4)
                Near(0, r(2), 4)
                Near(4, r(3))
                Near(Math.Sqrt(3) * 4, r(4))
            Next
        End Using
    End Sub

    <Fact>
    Sub MaterialTable_ListsEachMaterialByItsNumber()
        Using Analysed("twomat.dat")
            Dim rows = ReportRows("材料番号    ヤング率")
            Assert.Equal({1, 1000, 0.25, 0.5}, rows(0).Select(Function(v) Math.Round(v, 4)))
            Assert.Equal({2, 2000, 0.3, 0.5}, rows(1).Select(Function(v) Math.Round(v, 4)))
        End Using
    End Sub
End Class
