''' <summary>
''' Drives Form1 as a user does: menu items are clicked, modal windows answered, and the picture
''' box is rendered as it is drawn on screen.
''' </summary>
Module FormDriver

    ''' <summary>
    ''' Runs action while a timer presses the AcceptButton of every modal window other than Form1
    ''' (the file dialog and message boxes). Returns how many windows it answered.
    ''' </summary>
    Function Answering(action As Action) As Integer
        Dim answered As Integer = 0
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If Not TypeOf f Is plane2ds.Form1 AndAlso f.Modal AndAlso f.AcceptButton IsNot Nothing Then
                        f.AcceptButton.PerformClick()
                        answered += 1
                    End If
                Next
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Dispose()
        End Try
        Return answered
    End Function

    Function ModelPath(model As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "models", model)
    End Function

    ''' <summary>Opens a new main window and reads the model through ファイル &gt; 読み込み.</summary>
    Function Opened(model As String) As plane2ds.Form1
        Dim f As New plane2ds.Form1
        f.Show()
        Application.DoEvents()
        f.OpenFileDialog1.FileName = ModelPath(model)
        Answering(Sub() f.読み込みToolStripMenuItem.PerformClick())
        Return f
    End Function

    ''' <summary>Reads the model and runs 解析 &gt; 実行, answering its closing message.</summary>
    Function Analysed(model As String) As plane2ds.Form1
        Dim f = Opened(model)
        Answering(Sub() f.実行ToolStripMenuItem.PerformClick())
        Return f
    End Function

    Function Render(f As plane2ds.Form1) As Bitmap
        Dim b As New Bitmap(f.PictureBox1.Width, f.PictureBox1.Height)
        f.PictureBox1.DrawToBitmap(b, New Rectangle(0, 0, b.Width, b.Height))
        Return b
    End Function

    ''' <summary>The points of the picture whose colour passes the test.</summary>
    Function Pixels(b As Bitmap, test As Func(Of Color, Boolean)) As List(Of Point)
        Dim found As New List(Of Point)
        For y = 0 To b.Height - 1
            For x = 0 To b.Width - 1
                If test(b.GetPixel(x, y)) Then found.Add(New Point(x, y))
            Next
        Next
        Return found
    End Function

    Function IsBlack(c As Color) As Boolean
        Return c.R < 60 AndAlso c.G < 60 AndAlso c.B < 60
    End Function

    Function IsRed(c As Color) As Boolean
        Return c.R > 200 AndAlso c.G < 80 AndAlso c.B < 80
    End Function

    ''' <summary>Restraint triangles (red) and load arrows (blue).</summary>
    Function IsSymbol(c As Color) As Boolean
        Return IsRed(c) OrElse (c.B > 200 AndAlso c.R < 80 AndAlso c.G < 80)
    End Function

    ''' <summary>Raises one of PictureBox1's own mouse events (OnMouseMove, OnMouseWheel, …).</summary>
    Sub Raise(f As plane2ds.Form1, handler As String, e As EventArgs)
        GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.PictureBox1, {e})
    End Sub

    ''' <summary>A private array of Form1, for values that the picture only shows by position.</summary>
    Function Field(Of T)(f As plane2ds.Form1, name As String) As T
        Return CType(GetType(plane2ds.Form1).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(f), T)
    End Function

    ''' <summary>
    ''' The all-numeric rows of Plane2dsResults.txt that follow the first line containing header.
    ''' </summary>
    Function ReportRows(header As String) As List(Of Double())
        Dim rows As New List(Of Double())
        Dim lines = File.ReadAllLines("Plane2dsResults.txt")
        Dim i = Array.FindIndex(lines, Function(l) l.Contains(header)) + 1
        Assert.True(i > 0, header)
        Do While i < lines.Length
            Dim tokens = lines(i).Split({" "c, vbTab}, StringSplitOptions.RemoveEmptyEntries)
            Dim values(tokens.Length - 1) As Double
            If tokens.Length = 0 OrElse Not tokens.Select(Function(s, k) Double.TryParse(s, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, values(k))).All(Function(ok) ok) Then Exit Do
            rows.Add(values)
            i += 1
        Loop
        Return rows
    End Function

    ''' <summary>Displacements (u, v) of a node, from the report's 変位 table.</summary>
    Function Displacement(node As Integer) As Double()
        For Each r In ReportRows(" 節点            u")
            For k = 0 To r.Length - 3 Step 3
                If r(k) = node Then Return {r(k + 1), r(k + 2)}
            Next
        Next
        Throw New KeyNotFoundException(CStr(node))
    End Function

    ''' <summary>Element rows of the report: number, σx, σy, τxy, Mises.</summary>
    Function ElementStresses() As List(Of Double())
        Return ReportRows(" 要素番号        σx")
    End Function

    ''' <summary>actual equals expected to 0.02% of scale (by default, of expected).</summary>
    Sub Near(expected As Double, actual As Double, Optional scale As Double = 0)
        Dim tolerance = 0.0002 * Math.Max(Math.Abs(expected), scale)
        Assert.InRange(actual, expected - tolerance, expected + tolerance)
    End Sub
End Module
