''' <summary>One test for each job of the main window, reached as a user reaches it.</summary>
Public Class JobTests

    <Fact>
    Sub Start_OpensTheMainWindowAndKeepsRunning()
        ' UseShellExecute must be False for the EnvironmentVariables set on the next line to reach
        ' the child process, and the quotes keep a base directory with spaces as one argument.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "plane2ds.exe") & """") With {.UseShellExecute = False}
        info.EnvironmentVariables("windir") = "C:\Windows"
        Using p = Process.Start(info)
            ' The test passes only if the program is still alive after five seconds. It kills the
            ' process before asserting, so a failed assertion never leaves it running.
            Threading.Thread.Sleep(5000)
            Dim running = Not p.HasExited
            If running Then p.Kill()
            Assert.True(running)
        End Using
    End Sub

    <Fact>
    Sub Read_ShowsCountsAndDrawsTheMesh_EvenWithElementsOutOfOrder()
        Using f As New plane2ds.Form1
            f.Show()
            f.OpenFileDialog1.FileName = ModelPath("bending.dat")
            ' Answering counts every modal window it accepted, so reading through the toolbar
            ' button must raise at least the file dialog and one message.
            Assert.True(Answering(Sub() f.ToolStripButton1.PerformClick()) >= 2, "file dialog and the element-order message")
            ' The status text is compared in full, spaces included, so it checks both counts and
            ' their format.
            Assert.Equal(" ■総節点数= 6  , 総要素数= 4", f.ToolStripStatusLabel1.Text)
            Assert.NotEmpty(Pixels(Render(f), AddressOf IsBlack))
            Assert.NotEmpty(Pixels(Render(f), AddressOf IsSymbol))
        End Using
    End Sub

    <Fact>
    Sub Analysis_PatchTestGivesTheExactUniformStress()
        ' L = 4, H = 2, t = 0.5, E = 1000, ν = 0.25, P = 10 on the right edge.
        Using f = Analysed("patch.dat")
            ' Worked numbers: σx = P/(H·t) = 10/(2·0.5) = 10, so εx = 10/1000 = 0.01 and u at x =
            ' 4 is 0.04. Then εy = −0.25·0.01 = −0.0025, so v over H = 2 is −0.005.
            Near(0.04, Displacement(3)(0))
            Near(0.04, Displacement(6)(0))
            Near(-0.005, Displacement(6)(1))
            ' An expected value of zero needs a scale; 0.0002·0.005 allows ±1e-6.
            Near(0, Displacement(3)(1), 0.005)
            For Each r In ElementStresses()
                Near(10, r(1))
                Near(0, r(2), 10)
                Near(0, r(3), 10)
                ' Under uniaxial stress the Mises value equals σx, so 10.
                Near(10, r(4))
            Next
            Assert.Equal(4, ElementStresses().Count)
            ' The largest |u| is √(0.04² + 0.005²) = √0.001625 ≈ 0.040311, at node 6.
            Assert.Contains("最大変位(絶対値)= 4.0311e-02 ( 節点番号 6 )", f.ToolStripStatusLabel1.Text)
            ' The run button stays enabled, and a second run solves the same loads again.
            Answering(Sub() f.ToolStripButton2.PerformClick())
            ' Displacement reads Plane2dsResults.txt again, so this checks the report written by
            ' the second run.
            Near(0.04, Displacement(6)(0))
        End Using
    End Sub

    <Fact>
    Sub MeshView_WithNumbers_AddsNodeAndElementNumbers()
        Using f = Analysed("patch.dat")
            ' A sum of channel distances under 40 around (135, 206, 235) matches anti-aliased
            ' sky-blue text as well as solid pixels.
            Dim skyBlue As Func(Of Color, Boolean) = Function(c) Math.Abs(c.R - 135) + Math.Abs(c.G - 206) + Math.Abs(c.B - 235) < 40
            f.番号なしToolStripMenuItem.PerformClick()
            ' This red baseline lets the numbered view be judged by the red it adds.
            Dim plainRed = Pixels(Render(f), AddressOf IsRed).Count
            Assert.Empty(Pixels(Render(f), skyBlue))
            f.番号ありToolStripMenuItem.PerformClick()
            Dim numbered = Render(f)
            Assert.NotEmpty(Pixels(numbered, skyBlue))
            Assert.True(Pixels(numbered, AddressOf IsRed).Count > plainRed, "the max-Mises node is numbered in red")
        End Using
    End Sub

    <Fact>
    Sub DeformedView_DrawsTheRedDottedShape()
        Using f = Analysed("patch.dat")
            f.番号なしToolStripMenuItem.PerformClick()
            Dim meshRed = Pixels(Render(f), AddressOf IsRed).Count
            f.番号表示なしToolStripMenuItem.PerformClick()
            ' More than 100 extra red pixels beyond the mesh view's red are needed, both with and
            ' without numbers.
            Assert.True(Pixels(Render(f), AddressOf IsRed).Count > meshRed + 100)
            f.節点要素番号表示ToolStripMenuItem.PerformClick()
            Assert.True(Pixels(Render(f), AddressOf IsRed).Count > meshRed + 100)
        End Using
    End Sub

    <Fact>
    Sub Contours_ShowEachComponent_AndAUniformFieldFallsBackToTheMesh()
        Dim greenBand As Func(Of Color, Boolean) = Function(c) c.G = 255 AndAlso c.R < 128 AndAlso c.B < 128
        Using f = Analysed("bending.dat")
            For Each item In {(f.MisesToolStripMenuItem, "Mises"), (f.SigmaxToolStripMenuItem, "Sigma_x"),
                              (f.SigmayToolStripMenuItem, "Sigma_y"), (f.TauxyToolStripMenuItem, "Tau_xy")}
                item.Item1.PerformClick()
                Assert.NotEmpty(Pixels(Render(f), greenBand))
                ' The pattern requires one digit, four decimals and a two-digit exponent. Node
                ' numbers 1 to 6 cover bending.dat's six nodes.
                Assert.Matches("■最大応力 \( " & item.Item2 & " \) = -?\d\.\d{4}e[-+]\d\d \( 節点番号 [1-6] \)", f.ToolStripStatusLabel1.Text)
            Next
        End Using
        Using f = Analysed("patch.dat")
            f.SigmayToolStripMenuItem.PerformClick()
            ' Painting a uniform σy field raises a message box, so the render itself runs inside
            ' Answering. The next render must show the black mesh with no contour band.
            Assert.True(Answering(Sub() Render(f)) >= 1, "Uniform color message")
            Dim mesh = Render(f)
            Assert.Empty(Pixels(mesh, greenBand))
            Assert.NotEmpty(Pixels(mesh, AddressOf IsBlack))
        End Using
        Using f = Analysed("layers.dat")
            ' Every corner of the stiff layer's elements holds the largest σx.
            f.SigmaxToolStripMenuItem.PerformClick()
            Assert.NotEmpty(Pixels(Render(f), greenBand))
        End Using
    End Sub

    <Fact>
    Sub Hover_InTheContourView_BoxesTheNodeValues()
        Using f = Analysed("bending.dat")
            f.MisesToolStripMenuItem.PerformClick()
            Dim lightYellow As Func(Of Color, Boolean) = Function(c) c.R = 255 AndAlso c.G = 255 AndAlso c.B = 224
            Assert.Empty(Pixels(Render(f), lightYellow))
            ' The pointer is placed 3 px right of and above the stored drawing position at index 6
            ' of xxg and yyg, close enough to hit that node.
            Raise(f, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, CInt(Field(Of Single())(f, "xxg")(6)) + 3, CInt(Field(Of Single())(f, "yyg")(6)) - 3, 0))
            Assert.NotEmpty(Pixels(Render(f), lightYellow))
        End Using
    End Sub

    <Fact>
    Sub ZoomPanAndSelect_MoveTheDrawing_AndDoubleClickRestoresIt()
        Using f = Opened("patch.dat")
            Dim symbols As Func(Of List(Of Point)) = Function() Pixels(Render(f), AddressOf IsSymbol)
            Dim before = symbols()
            ' A delta of 120 is one wheel notch at (300, 300).
            Raise(f, "OnMouseWheel", New MouseEventArgs(MouseButtons.None, 0, 300, 300, 120))
            Dim zoomed = symbols()
            Assert.True(zoomed.Count > before.Count, "symbols grow with the zoom")
            Raise(f, "OnDoubleClick", EventArgs.Empty)
            Assert.Equal(before, symbols())
            Raise(f, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
            Raise(f, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 150, 130, 0))
            Raise(f, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 150, 130, 0))
            ' Dragging from (100, 100) to (150, 130) must shift every symbol pixel by exactly (50,
            ' 30). The row-major order of Pixels survives the shift, so the lists compare item by
            ' item.
            Assert.Equal(before.Select(Function(p) New Point(p.X + 50, p.Y + 30)), symbols())
            Raise(f, "OnDoubleClick", EventArgs.Empty)
            Raise(f, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 20, 20, 0))
            Raise(f, "OnMouseMove", New MouseEventArgs(MouseButtons.Right, 0, 80, 60, 0))
            ' While the right button is held, a 60 × 40 rectangle outline of about 200 px must
            ' appear.
            Assert.True(symbols().Count > before.Count + 150, "red selection rectangle")
            Raise(f, "OnMouseUp", New MouseEventArgs(MouseButtons.Right, 1, 80, 60, 0))
            Assert.Equal(before, symbols())
        End Using
    End Sub

    <Fact>
    Sub Copy_PutsTheDrawnContourOnTheClipboard()
        Using f = Analysed("bending.dat")
            f.MisesToolStripMenuItem.PerformClick()
            f.コピーToolStripMenuItem.PerformClick()
            ' After the copy, PictureBox1.Image holds a bitmap the size of the picture box with
            ' the drawn contour in it.
            Dim copied = CType(f.PictureBox1.Image, Bitmap)
            Assert.Equal(f.PictureBox1.Size, copied.Size)
            Assert.NotEmpty(Pixels(copied, Function(c) c.R = 0 AndAlso c.G = 255 AndAlso c.B < 128))
            f.ToolStripButton3.PerformClick()
        End Using
    End Sub

    <Fact>
    Sub Version_OpensTheVersionWindow()
        Using f As New plane2ds.Form1
            f.Show()
            f.VersionToolStripMenuItem.PerformClick()
            ' Single fails unless exactly one version window is open.
            Dim version = Application.OpenForms.OfType(Of plane2ds.Form2)().Single()
            Assert.Contains(version.Controls.Cast(Of Control)(), Function(c) c.Text = "Ver.1.03 (2026)")
            version.AcceptButton.PerformClick()
            ' The accept button must close the window.
            Assert.Empty(Application.OpenForms.OfType(Of plane2ds.Form2)())
        End Using
    End Sub

    <Fact>
    Sub Resize_RefitsTheModelToThePicture()
        Using f = Opened("patch.dat")
            ' The width is the pixel span between the leftmost and rightmost symbol pixels.
            Dim width As Func(Of Integer) = Function()
                                                Dim symbols = Pixels(Render(f), AddressOf IsSymbol)
                                                Return symbols.Max(Function(p) p.X) - symbols.Min(Function(p) p.X)
                                            End Function
            Dim before = width()
            f.Width += 300
            ' DoEvents lets the resize and repaint run before the width is measured again.
            Application.DoEvents()
            Assert.True(width() > before + 100)
        End Using
    End Sub
End Class
