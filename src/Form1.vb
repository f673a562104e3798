''' <summary>
''' Runs a two-dimensional linear elastic finite element analysis on three-node constant-strain
''' triangles and draws the mesh, supports, loads, deformed shape and stress contours in a picture
''' box. Loading a data file fills the form-level model arrays and maps model coordinates to pixel
''' positions through scaleset. Running the analysis calls alloc, fmtk, fix1, skyline1 and Output1
''' in that order: they build a skyline profile, assemble the upper triangle of the global
''' stiffness, impose prescribed displacements, solve by LDLᵀ factorization, and write element and
''' node-averaged stresses to a text report. Arrays are indexed from 1, with degree of freedom 2n-1
''' for x and 2n for y of node n. All drawing happens in the Paint handler, which picks layers by
''' DrawMode and applies the pan offset and zoom factor kept by the mouse handlers.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Upper bound on node and element numbers. Every per-node and per-element array below is sized
    ''' from it, and index 0 is never used.
    ''' </summary>
    Dim nmax As Integer = 30000
    ''' <summary>
    ''' Two degrees of freedom per node, so per-DOF arrays need twice the node bound.
    ''' </summary>
    Dim nmax2 As Integer = nmax * 2
    ''' <summary>
    ''' Node coordinates in model units, as read from the data file.
    ''' </summary>
    Dim xx(nmax), yy(nmax) As Single
    ''' <summary>
    ''' Element connectivity: ndn(e, 1..3) are the three node numbers of triangle e, and column 0 is
    ''' unused.
    ''' </summary>
    Dim ndn(nmax, 3) As Integer
    ''' <summary>
    ''' Node positions in pixels at zoom 1 and zero offset, filled from xx and yy through sx, sy,
    ''' xoff and yoff.
    ''' </summary>
    Dim xxg(nmax), yyg(nmax) As Single
    ''' <summary>
    ''' ifix holds a nonzero flag for each constrained DOF. ff records the node number of each load
    ''' entry.
    ''' </summary>
    Dim ifix(nmax2), ff(nmax2) As Integer
    ''' <summary>
    ''' tu holds the prescribed values before the solve and the full displacement solution after
    ''' skyline1; tu0 keeps the prescribed values exactly as read.
    ''' </summary>
    Dim tu(nmax2), tu0(nmax2) As Single
    ''' <summary>
    ''' tf is the right-hand side, which fix1 and skyline1 overwrite; tf0 keeps the loads as read so
    ''' that a run can start again from them.
    ''' </summary>
    Dim tf(nmax2), tf0(nmax2) As Single
    ''' <summary>
    ''' Young's modulus, Poisson's ratio and thickness, indexed by material number. A thickness of
    ''' zero selects plane strain in fmtk and Output1.
    ''' </summary>
    Dim ee(nmax), pp(nmax), hh(nmax) As Single
    ''' <summary>
    ''' Material number of each element.
    ''' </summary>
    Dim mm(nmax) As Integer
    ''' <summary>
    ''' np nodes, nm materials, ne elements, nb constrained nodes. ibound lists the constrained node
    ''' numbers and iload the loaded ones.
    ''' </summary>
    Dim np, nm, ne, nb, ibound(nmax), iload(nmax) As Integer
    Dim nf, np2 As Integer
    Dim ihmax As Integer
    ''' <summary>
    ''' Skyline profile tables. io(i) is the first row stored in column i, and lo(i) is the position
    ''' in tk of that column's diagonal.
    ''' </summary>
    Dim io(1500000), lo(1500000) As Long
    ''' <summary>
    ''' Upper triangle of the global stiffness, stored column by column. Entry (row j, column i)
    ''' with io(i) &lt;= j &lt;= i sits at tk(lo(i) - i + j).
    ''' </summary>
    Dim tk(4000000) As Single
    ''' <summary>
    ''' Per-element stresses: column 1 Mises, 2 σx, 3 σy, 4 τxy.
    ''' </summary>
    Dim sigma(nmax, 4) As Single
    ''' <summary>
    ''' Node stresses with the same column meaning as sigma, averaged from the surrounding elements
    ''' by area.
    ''' </summary>
    Dim stress(nmax, 4) As Single
    ''' <summary>
    ''' Linear map from model to pixel coordinates (pixel = s * model + off), and dxy, the larger
    ''' extent of the model; these are declared without a type.
    ''' </summary>
    Public sx, sy, xoff, yoff, dxy, fname, fname2
    ''' <summary>
    ''' Deformed node coordinates in model units, rebuilt on every call to Deformed.
    ''' </summary>
    Dim xx1(nmax), yy1(nmax) As Single
    Public xmax!, ymax!, xmin!, ymin!
    ''' <summary>
    ''' Column of stress (1 to 4) that the contour map shows.
    ''' </summary>
    Dim stresslabel As Integer
    ''' <summary>
    ''' Per column, the node stress with the largest magnitude (kept with its sign) and the node
    ''' where it occurs.
    ''' </summary>
    Dim stressmax(4) As Single, stressmaxnode(4) As Integer
    ''' <summary>
    ''' Largest nodal displacement magnitude and its node.
    ''' </summary>
    Dim dismax As Single, dismaxnode As Integer
    Public name0 As String
    ''' <summary>
    ''' Selects the layers that Paint draws. Zero, the value before any file is loaded, draws
    ''' nothing.
    ''' </summary>
    Dim DrawMode As Integer

    ' 拡大縮小・移動用
    Dim offset As PointF = New PointF(0, 0)
    ''' <summary>
    ''' Pan and zoom applied on top of the xxg/yyg pixel positions, so screen = xxg * zoomFactor +
    ''' offset.
    ''' </summary>
    Dim zoomFactor As Single = 1.0F
    Dim isDragging As Boolean = False
    Dim dragStart As Point

    ' 選択用
    Dim isSelecting As Boolean = False
    ''' <summary>
    ''' Right-drag rectangle corners in untransformed screen pixels.
    ''' </summary>
    Dim selectStart As Point
    Dim selectEnd As Point
    Dim selectedNodes As New List(Of Integer)

    ''' <summary>
    ''' Node under the cursor, or -1 if none is within reach. FindNearestNode sets it and
    ''' DrawStressLabel reads it.
    ''' </summary>
    Dim pickedNode As Integer = -1
    Private bmp As Bitmap
    Dim myfont1 As New Font("Century", 10)
    Dim myfont2 As New Font("Century", 8)

    ''' <summary>
    ''' Redraws the whole picture on every invalidate. The helpers draw in world pixels under the
    ''' pan and zoom transform, and the label helpers undo the transform themselves.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        Dim g As Graphics = e.Graphics

        ' ズームと移動のための変換
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The translate is set first and the scale second, and both prepend, so a point is scaled
        ' before it is shifted. This matches the screen = p * zoomFactor + offset formula used by
        ' the label and pick code.
        g.TranslateTransform(offset.X, offset.Y)
        g.ScaleTransform(zoomFactor, zoomFactor)

        ' DrawMesh or ContourMap comes first in each case because both clear the canvas. Layers
        ' drawn before them would be wiped.
        Select Case DrawMode
            Case 1
                DrawMesh(g)
                DrawBoundaryCondition(g)
            Case 2
                DrawMesh(g)
                DrawNodeNumber(g)
                DrawElementNumber(g)
                DrawBoundaryCondition(g)
            Case 3
                DrawMesh(g)
                Dim arrowLength As Single = 0.04 * PictureBox1.Width
            Case 4
                DrawMesh(g)
                Deformed(g)
                DrawBoundaryCondition(g)
            Case 5
                DrawMesh(g)
                Deformed(g)
                DrawNodeNumber(g)
                DrawElementNumber(g)
                DrawBoundaryCondition(g)
            Case 6
                ContourMap(g)
                DrawStressLabel(g)
                DrawBoundaryCondition(g)
        End Select

        ' 選択矩形の描画 (スクリーン座標系で描画するため変換を解除)
        If isSelecting Then
            ' The mouse positions are in screen pixels, so the rectangle must be drawn without pan
            ' and zoom.
            g.ResetTransform()

            Dim x = Math.Min(selectStart.X, selectEnd.X)
            Dim y = Math.Min(selectStart.Y, selectEnd.Y)
            Dim w = Math.Abs(selectStart.X - selectEnd.X)
            Dim h = Math.Abs(selectStart.Y - selectEnd.Y)
            g.DrawRectangle(Pens.Red, x, y, w, h)
        End If


    End Sub
    ''' <summary>
    ''' Draws a yellow box next to the picked node listing its displacements and node-averaged
    ''' stresses. It is called only in contour mode, after an analysis has filled tu and stress.
    ''' </summary>
    Private Sub DrawStressLabel(g As Graphics)
        If pickedNode < 0 Then Exit Sub

        ' The node's screen position is computed by hand because the text is drawn after the
        ' transform is reset, which keeps the font size fixed while zooming.
        Dim screenX As Integer = CInt((xxg(pickedNode) * zoomFactor + offset.X))
        Dim screenY As Integer = CInt((yyg(pickedNode) * zoomFactor + offset.Y))

        Dim labelText As String
        ' The Mises maximum node gets an extra note in its label.
        If pickedNode = stressmaxnode(1) Then
            labelText = $"Node {pickedNode}" & vbCrLf & $"ux = {tu(2 * pickedNode - 1):F2}" & vbCrLf & $"vy = {tu(2 * pickedNode):F2}" & vbCrLf & $"σx = {stress(pickedNode, 2):F2}" & vbCrLf & $"σy = {stress(pickedNode, 3):F2}" & vbCrLf & $"τxy = {stress(pickedNode, 4):F2}" & vbCrLf & $"Mises = {stress(pickedNode, 1):F2}(ここが最大応力です)"
        Else
            labelText = $"Node {pickedNode}" & vbCrLf & $"ux = {tu(2 * pickedNode - 1):F2}" & vbCrLf & $"vy = {tu(2 * pickedNode):F2}" & vbCrLf & $"σx = {stress(pickedNode, 2):F2}" & vbCrLf & $"σy = {stress(pickedNode, 3):F2}" & vbCrLf & $"τxy = {stress(pickedNode, 4):F2}" & vbCrLf & $"Mises = {stress(pickedNode, 1):F2}"
        End If

        Dim fontMain As New Font("Meiryo UI", 7)
        Dim sizeMain As SizeF = g.MeasureString(labelText, fontMain)
        ' The box sits 10 pixels to the right of the node with its bottom at node height, and is
        ' padded by 4 pixels for the border.
        Dim rectMain As New RectangleF(screenX + 10, screenY - sizeMain.Height, sizeMain.Width + 4, sizeMain.Height + 4)

        ' スクリーン座標で描画するため変換を一旦解除
        Dim oldTransform As Drawing2D.Matrix = g.Transform.Clone()
        g.ResetTransform()

        g.FillRectangle(Brushes.LightYellow, rectMain)
        g.DrawRectangle(Pens.Black, Rectangle.Round(rectMain))
        g.DrawString(labelText, fontMain, Brushes.Black, screenX + 12, screenY - sizeMain.Height + 2)

        ' 元の変換状態に戻す
        g.Transform = oldTransform
    End Sub


    ''' <summary>
    ''' Draws every triangle as three edges from the xxg/yyg pixel positions, plus a title with the
    ''' model name and the current time.
    ''' </summary>
    Private Sub DrawMesh(g As Graphics)
        Dim pn As New Pen(Color.Black, 0.75F)
        Dim i As Integer
        Dim x10, y10, x20, y20, x30, y30 As Single

        ' Clearing here makes DrawMesh the base layer of each mesh-based draw mode.
        g.Clear(Color.White)
        For i = 1 To ne
            x10 = xxg(ndn(i, 1))
            y10 = yyg(ndn(i, 1))
            x20 = xxg(ndn(i, 2))
            y20 = yyg(ndn(i, 2))
            x30 = xxg(ndn(i, 3))
            y30 = yyg(ndn(i, 3))
            g.DrawLine(pn, x10, y10, x20, y20)
            g.DrawLine(pn, x20, y20, x30, y30)
            g.DrawLine(pn, x30, y30, x10, y10)
        Next
        ' The title is placed at 10% of the width and 5% of the height and goes through the zoom
        ' transform, so it moves and scales with the mesh.
        Dim dx As Single = 0.1 * PictureBox1.Width
        Dim dy As Single = 0.05 * PictureBox1.Height
        g.DrawString(name0 & " ( " & Now & " )", myfont1, Brushes.Black, dx, dy)

        Exit Sub
    End Sub
    ''' <summary>
    ''' Overlays the deformed mesh as red dotted lines, with displacements magnified so that the
    ''' largest one appears at a fixed fraction of the model size.
    ''' </summary>
    Private Sub Deformed(g As Graphics)
        Dim i As Integer
        Dim xx1max As Single = 0.0
        Dim xxx1, dsx, dsy, dscale As Single

        ' The largest absolute value over all DOFs, x and y mixed, sets the magnification.
        For i = 1 To np2
            xxx1 = Math.Abs(tu(i))
            If xxx1 >= xx1max Then xx1max = xxx1
        Next
        ' With no displacement at all, a unit scale avoids dividing by zero; the deformed mesh
        ' then coincides with the original.
        If xx1max = 0 Then
            dscale = 1.0
        Else
            ' The largest component is drawn at 8% of dxy. For example, dxy = 10 and a largest
            ' |tu| of 0.02 give dscale = 40, so that displacement appears as 0.8 model units.
            dscale = 0.08 * Math.Abs(dxy) / xx1max
        End If
        For i = 1 To np
            xx1(i) = 0.0F
            yy1(i) = 0.0F
        Next i

        ' Deformed coordinates stay in model units and are mapped with the same sx, sy, xoff and
        ' yoff that produced xxg, so they line up with the undeformed mesh.
        For i = 1 To np
            xx1(i) = xx(i) + dscale * tu(2 * i - 1)
            yy1(i) = yy(i) + dscale * tu(2 * i)
            ' The "Max" marker for the largest displacement is placed at the node's undeformed
            ' position.
            If i = dismaxnode Then
                dsx = sx * xx(i) + xoff
                dsy = sy * yy(i) + yoff
                g.DrawString("Max", myfont2, Brushes.Red, dsx, dsy)

            End If

        Next i
        Dim pn As New Pen(Color.Red, 0.75F)
        pn.DashStyle = Drawing2D.DashStyle.Dot ' 点線

        ' Each element's three deformed corners are mapped to pixels and joined in the same order
        ' as in DrawMesh.
        For i = 1 To ne
            Dim x0 As Single = sx * xx1(ndn(i, 1)) + xoff
            Dim y0 As Single = sy * yy1(ndn(i, 1)) + yoff
            Dim x1 As Single = sx * xx1(ndn(i, 2)) + xoff
            Dim y1 As Single = sy * yy1(ndn(i, 2)) + yoff
            Dim x2 As Single = sx * xx1(ndn(i, 3)) + xoff
            Dim y2 As Single = sy * yy1(ndn(i, 3)) + yoff

            g.DrawLine(pn, x0, y0, x1, y1)
            g.DrawLine(pn, x1, y1, x2, y2)
            g.DrawLine(pn, x2, y2, x0, y0)
        Next
    End Sub

    ''' <summary>
    ''' Builds the skyline profile. io(i) becomes the lowest row coupled to DOF i by any element,
    ''' and lo(i) becomes the cumulative position of each column's diagonal in tk.
    ''' </summary>
    Private Sub alloc()
        Dim i, ie, m, j, k, is1 As Integer
        Dim node(3) As Integer
        Dim jmin As Integer

        ' With no coupling, each column starts at its own diagonal.
        For i = 1 To np2
            io(i) = i
        Next

        For ie = 1 To ne
            node(1) = ndn(ie, 1)
            node(2) = ndn(ie, 2)
            node(3) = ndn(ie, 3)
            ' Taking the smallest node of the element makes its x DOF the highest row that any of
            ' the element's six DOFs reaches.
            jmin = node(1)
            If node(2) < jmin Then jmin = node(2)
            If node(3) < jmin Then jmin = node(3)
            ' jmin is the lowest node number of the element, so is1 is the first DOF the
            ' element couples. For example, nodes 5, 3, 8 give is1 = 5, and DOFs 5…16 reach up to
            ' row 5.
            is1 = 2 * jmin - 1
            ' Both DOFs of each corner lower their column start to is1 whenever it is above it, so
            ' every entry that fmtk adds lies inside the profile.
            For m = 1 To 3
                j = 2 * node(m) - 1
                k = j + 1
                If is1 < io(j) Then io(j) = is1
                If is1 < io(k) Then io(k) = is1
            Next
        Next
        ' Column 1 holds only its diagonal, at tk(1).
        lo(1) = 1
        For i = 2 To np2
            ' Column i stores i - io(i) + 1 entries ending at its diagonal. For example, io(2) = 1
            ' gives lo(2) = 1 + 2 - 1 + 1 = 3, so column 2 occupies tk(2) and tk(3).
            lo(i) = lo(i - 1) + i - io(i) + 1
        Next
        ' The total profile length is checked against a fixed limit. The caller checks the same
        ' condition and stops before fmtk.
        If lo(np2) > 500000 Then
            MessageBox.Show("Memory over  Table lo = " & CStr(lo(np2)))
            Debugger.Break()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Assembles the global stiffness into tk. For each triangle it forms the strain matrix B and
    ''' the elasticity matrix D, computes t·A·BᵀDB, and adds the upper-triangle terms at their
    ''' skyline positions.
    ''' </summary>
    Sub fmtk()
        Dim i, j, k, ie, m, n, n1, l As Integer
        Dim b(3, 6), de(3, 3), db(3, 6), bdb(6, 6), ae(6) As Single
        Dim x10, y10, x20, y20, x30, y30, area, em, pr, hk, mat As Single
        Dim det, a11, a12, coef As Single
        ' Zeroing the whole profile first lets each element add into tk.
        For i = 1 To lo(np2)
            tk(i) = 0.0
        Next

        For ie = 1 To ne
            i = ndn(ie, 1)
            j = ndn(ie, 2)
            k = ndn(ie, 3)
            x10 = xx(i)
            y10 = yy(i)
            x20 = xx(j)
            y20 = yy(j)
            x30 = xx(k)
            y30 = yy(k)
            mat = mm(ie)
            em = ee(mat)
            pr = pp(mat)
            hk = hh(mat)
            ' det is twice the signed area of the triangle. Corners given clockwise give a
            ' negative det, and B divides by the signed value.
            det = (x20 - x10) * (y30 - y10) - (y20 - y10) * (x30 - x10)
            area = Math.Abs(det) / 2.0
            ' For plane stress the area is multiplied by the thickness, so the stiffness becomes
            ' the element volume times BᵀDB. Zero thickness leaves the plain area, which gives a
            ' plane strain stiffness per unit thickness.
            If hk <> 0.0 Then area = area * hk
            ' Row 1 gives εx from the x displacements (odd columns) and row 2 gives εy from the y
            ' displacements (even columns). The entries that are never assigned stay zero, because
            ' b is a fresh local array on each call.
            b(1, 1) = (y20 - y30) / det
            b(1, 3) = (y30 - y10) / det
            b(1, 5) = (y10 - y20) / det
            b(2, 2) = (x30 - x20) / det
            b(2, 4) = (x10 - x30) / det
            b(2, 6) = (x20 - x10) / det
            ' The shear row takes ∂/∂y on the x displacements and ∂/∂x on the y displacements, so
            ' γxy = ∂u/∂y + ∂v/∂x.
            For l = 1 To 5 Step 2
                b(3, l) = b(2, l + 1)
                b(3, l + 1) = b(1, l)
            Next
            ' Nonzero thickness selects the plane stress D matrix. For example, E = 200 and ν =
            ' 0.25 give a11 = 213.33, a12 = 53.33 and a shear term of 80.
            If hk <> 0.0 Then
                a11 = em / (1.0 - pr * pr)
                a12 = a11 * pr
                coef = 0.5 * em / (1.0 + pr)
            Else
                ' The plane strain D matrix; ν = 0.5 makes 1 - 2ν zero.
                a11 = em * (1.0 - pr) / ((1.0 + pr) * (1.0 - 2.0 * pr))
                a12 = em * pr / ((1.0 + pr) * (1.0 - 2.0 * pr))
                coef = 0.5 * em / (1.0 + pr)
            End If
            de(1, 1) = a11
            de(1, 2) = a12
            de(2, 1) = a12
            de(2, 2) = a11
            de(3, 3) = coef
            ' db = D·B (3×6), then bdb = BᵀD B (6×6), then the area or volume scaling in place.
            mult(de, b, db, 3, 3, 6)
            wult(b, db, bdb, 6, 3, 6)
            sult(area, bdb, 6)
            '-------- 全体剛性マトリックスへのアセンブリー ----------
            ae(1) = 2 * i - 1
            ' ae maps local rows 1..6 to global DOFs in the order x and y of corner 1, then of
            ' corner 2, then of corner 3.
            ae(2) = 2 * i
            ae(3) = 2 * j - 1
            ae(4) = 2 * j
            ae(5) = 2 * k - 1
            ae(6) = 2 * k
            For m = 1 To 6
                For n = 1 To 6
                    ' Only pairs with global row <= global column are added, since tk stores the
                    ' upper triangle. The symmetric lower term is the same value.
                    If ae(m) <= ae(n) Then
                        ' The row sits (column - row) places above the column's diagonal. For
                        ' example, row 3 and column 6 go to tk(lo(6) - 3).
                        n1 = lo(ae(n)) - (ae(n) - ae(m))
                        tk(n1) = tk(n1) + bdb(m, n)
                    End If
                Next
            Next
        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Computes c = a·b, where a is l×m and b is m×n. Every c(i, j) is overwritten, so c needs no
    ''' clearing.
    ''' </summary>
    Public Sub mult(ByRef a(,) As Single, ByRef b(,) As Single, ByRef c(,) As Single, ByVal l As Integer, ByVal m As Integer, ByVal n As Integer)
        Dim i, j, k As Integer

        For i = 1 To l
            For j = 1 To n
                c(i, j) = 0.0
                For k = 1 To m
                    c(i, j) = c(i, j) + a(i, k) * b(k, j)
                Next
            Next
        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Computes c = aᵀ·b, where a is m×l, by reading a with its indices swapped rather than
    ''' building the transpose.
    ''' </summary>
    Public Sub wult(ByRef a(,) As Single, ByRef b(,) As Single, ByRef c(,) As Single, ByVal l As Integer, ByVal m As Integer, ByVal n As Integer)
        Dim i, j, k As Integer

        For i = 1 To l
            For j = 1 To n
                c(i, j) = 0.0
                For k = 1 To m
                    c(i, j) = c(i, j) + a(k, i) * b(k, j)
                Next
            Next
        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Computes c = a·b for an m×n matrix a and a vector b of length n.
    ''' </summary>
    Public Sub vult(ByRef a(,) As Single, ByRef b() As Single, ByRef c() As Single, ByVal m As Integer, ByVal n As Integer)
        Dim i, j As Integer

        For i = 1 To m
            c(i) = 0.0
            For j = 1 To n
                c(i) = c(i) + a(i, j) * b(j)
            Next
        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Multiplies the leading n×n block of b by the scalar a, in place.
    ''' </summary>
    Public Sub sult(ByRef a As Single, ByRef b(,) As Single, ByVal n As Integer)
        Dim i, j As Integer
        For i = 1 To n
            For j = 1 To n
                b(i, j) = a * b(i, j)
            Next
        Next
        Exit Sub
    End Sub
    ''' <summary>
    ''' Imposes prescribed displacements on the assembled system. Each fixed DOF's known value times
    ''' its stiffness column moves to the right-hand side, its row and column are zeroed, and its
    ''' equation becomes 1·u = value.
    ''' </summary>
    Private Sub fix1()

        Dim i, j As Integer

        ' Every nonzero ifix counts as fixed, and the value comes from tu, which the loader filled
        ' for constrained DOFs and left zero elsewhere.
        For i = 1 To np2
            If ifix(i) <> 0 Then
                ' Entries above the diagonal in column i are rows io(i)..i-1. They are the
                ' coupling terms of the earlier equations with DOF i.
                If i <> 1 And io(i) <> i Then
                    For j = io(i) To i - 1
                        ' The known value times the coupling moves into equation j's right-hand
                        ' side before the entry is zeroed. The order matters, because zeroing
                        ' first would lose the term.
                        tf(j) = tf(j) - tu(i) * tk(lo(i) - i + j)
                        tk(lo(i) - i + j) = 0.0
                    Next
                End If
                ' Coupling with later DOFs is stored in column j at row i, and it exists only
                ' where column j's profile reaches up to i.
                If i <> np2 Then
                    For j = i + 1 To np2
                        If io(j) <= i Then
                            tf(j) = tf(j) - tu(i) * tk(lo(j) - j + i)
                            tk(lo(j) - j + i) = 0.0
                        End If
                    Next
                End If
                ' Unit diagonal and right-hand side equal to the prescribed value, so the solver
                ' returns exactly that value for this DOF.
                tk(lo(i)) = 1.0
                tf(i) = tu(i)
                ' The column is shortened to its diagonal, so skyline1 skips its zeroed entries.
                ' Zeroed entries in later columns stay stored and only contribute zeros.
                io(i) = i
            End If
        Next


    End Sub
    ''' <summary>
    ''' Solves tk·u = tf in place by LDLᵀ on the skyline. tk becomes the unit lower factor (stored
    ''' transposed, above the diagonal) with D on the diagonal, tf becomes the solution, and the
    ''' result is copied into tu. Every pivot tk(lo(j)) must stay nonzero, which needs enough fixed
    ''' DOFs to stop rigid-body motion.
    ''' </summary>
    Private Sub skyline1()

        Dim i, j, k, jh As Integer
        Dim s, ttt As Single

        ' Columns are processed left to right, so every earlier column is already fully factored
        ' when column i is reduced.
        For i = 2 To np2
            If io(i) <> i Then
                For j = io(i) To i - 1
                    If io(j) <> j Then
                        ' The inner product only covers rows that both columns store. It starts at
                        ' the lower of the two profiles, max(io(i), io(j)).
                        jh = io(i)
                        If io(j) > jh Then jh = io(j)
                        ttt = 0.0
                        ' Here tk(.., i) still holds unscaled reduced entries and tk(.., j) holds
                        ' finished factor entries, the Crout form of g_ji = a_ji - Σ l_kj g_ki.
                        For k = jh To j - 1
                            ttt = ttt + tk(lo(i) - i + k) * tk(lo(j) - j + k)
                        Next
                        tk(lo(i) - i + j) = tk(lo(i) - i + j) - ttt
                    End If
                Next

                ' Each reduced entry g is divided by pivot d_j to give l, and d_i is reduced by Σ
                ' g·l. The division must come after the whole column has been reduced above.
                ttt = 0.0
                For j = io(i) To i - 1
                    s = tk(lo(i) - i + j) / tk(lo(j))
                    ttt = ttt + tk(lo(i) - i + j) * s
                    tk(lo(i) - i + j) = s
                Next
                tk(lo(i)) = tk(lo(i)) - ttt
            End If
        Next
        ' Forward substitution with the unit lower factor, one column's stored rows at a time.
        For i = 2 To np2
            ttt = 0.0
            If io(i) <> i Then
                For j = io(i) To i - 1
                    ttt = ttt + tk(lo(i) - i + j) * tf(j)
                Next
                tf(i) = tf(i) - ttt
            End If
        Next
        ' Divides by the diagonal D.
        For i = 1 To np2
            tf(i) = tf(i) / tk(lo(i))
        Next
        ' Back substitution goes from the last DOF upward. Each solved value is subtracted from
        ' the rows above it in its column.
        For i = np2 To 2 Step -1
            If io(i) <> i Then
                For j = io(i) To i - 1
                    tf(j) = tf(j) - tk(lo(i) - i + j) * tf(i)
                Next
            End If
        Next
        ' tf now holds the displacements. The prescribed DOFs come back with their imposed values
        ' because of the unit rows set by fix1.
        For i = 1 To np2
            tu(i) = tf(i)
        Next


        '-------- 直接法による連立方程式の求解終了 ----------

    End Sub
    ''' <summary>
    ''' Writes the analysis report and fills the stress arrays. Per element it recovers σ = D·B·u
    ''' and the Mises value, then averages these to the nodes by area and records the largest nodal
    ''' stress and displacement for the displays and the status bar.
    ''' </summary>
    Sub Output1()
        Dim b(3, 6), de(3, 3), db(3, 6), bdb(6, 6), ap(6), t(3) As Single
        Dim x10, y10, x20, y20, x30, y30 As Single
        Dim area, em, pr, hk, stress1 As Single
        Dim i, m, ie, j, k, l, kk As Integer
        Dim t11, t12, t21 As Single
        Dim det, a11, a12 As Single
        Dim pai As Single
        Dim theta, beta As Single
        Dim coef, t11p, t22p, tang As Single
        Dim sum As Object
        Dim outfile As String


        ' The relative name puts the report in the process's current directory, and
        ' OpenMode.Output replaces any earlier file.
        outfile = "Plane2dsResults.txt"
        ' File number 1 is shared with the loader; each routine closes it before the other can
        ' open it.
        FileOpen(1, outfile, OpenMode.Output)
        Print(1, "********************************************************" + vbCrLf)
        Print(1, "*          有限要素法による平面弾性問題解析            *" + vbCrLf)
        Print(1, "*            ==  三角形一定ひずみ要素  ==              *" + vbCrLf)
        Print(1, "*               (  Skyline Method, VB2026 )            *" + vbCrLf)
        Print(1, "*                         Ver.1.03 (2026)              *" + vbCrLf)
        Print(1, "*                                                      *" + vbCrLf)
        Print(1, "*      ==  DATE & TIME " & Now & " == " & Space(10) & "*" + vbCrLf)
        Print(1, "* Copyright(C) 2026- All Rights Reserved by K. MORITA  *" + vbCrLf)
        Print(1, "*                  morita@mail.example                 *" + vbCrLf)
        Print(1, "********************************************************" + vbCrLf)
        Print(1, vbCrLf)

        Print(1, "File name ==> " & fname & Space(4) & vbCrLf)
        Print(1, vbCrLf)


        'アウトプットファイル出力１---------------------
        Print(1, " 総 節 点 数    = " & CStr(np) + vbCrLf)
        Print(1, " 総 材 料 数    = " & CStr(nm) + vbCrLf)
        Print(1, " 総 要 素 数    = " & CStr(ne) + vbCrLf)
        Print(1, " 拘 束 節 点 数 = " & CStr(nb) + vbCrLf)
        Print(1, " 荷 重 節 点 数 = " & CStr(nf) + vbCrLf)
        Print(1, vbCrLf)

        Print(1, "        ===========   節    点   デ　ー　タ   ============", vbCrLf)
        Print(1, " 節点番号    X-座 標        Y-座 標     節点番号       X-座 標       Y-座 標", vbCrLf)
        ' Two nodes per line. An odd node count leaves the last node alone on its own line.
        For i = 1 To np Step 2
            If (i < np) Then
                Print(1, i, xx(i), yy(i), i + 1, xx(i + 1), yy(i + 1), vbCrLf)
            Else
                Print(1, i, xx(i), yy(i), vbCrLf)
            End If
        Next
        Print(1, vbCrLf)

        'アウトプットファイル出力１---------------------
        Print(1, vbCrLf)

        Print(1, "        ====== 材  料  デ  ー  タ ======" + vbCrLf)
        Print(1, "材料番号    ヤング率    ポアソン比    板  厚" + vbCrLf)
        For j = 1 To nm
            Print(1, j, Space(3) & CStr(ee(j)), pp(j), hh(j), vbCrLf)
        Next
        Print(1, vbCrLf)

        'アウトプットファイル出力２---------------------
        Print(1, vbCrLf)
        Print(1, "        ========= 要  素  デ  ー  タ ===========", vbCrLf)
        Print(1, " 要素番号    I             J             K         材料番号", vbCrLf)
        For i = 1 To ne
            Print(1, i, ndn(i, 1), ndn(i, 2), ndn(i, 3), mm(i), vbCrLf)
        Next


        'アウトプットファイル出力３---------------------
        Print(1, vbCrLf)
        Print(1, vbCrLf)
        Print(1, "        ========= 拘   束   条   件 =========", vbCrLf)
        Print(1, " 拘束節点番号  IX      X-変位拘束値      IY       Y-変位拘束値", vbCrLf)
        For j = 1 To np
            ' Only nodes with at least one flagged direction are listed, using the values kept in
            ' tu0.
            If (ifix(2 * j - 1) <> 0 Or ifix(2 * j) <> 0) Then
                Print(1, Space(3) & CStr(j), Space(3) & CStr(ifix(2 * j - 1)), tu0(2 * j - 1), ifix(2 * j), tu0(2 * j), vbCrLf)
            End If
        Next
        'アウトプットファイル出力４---------------------
        If nf <> 0 Then
            Print(1, vbCrLf)
            Print(1, vbCrLf)
            Print(1, "   ======== 荷   重   条   件 ========", vbCrLf)
            Print(1, " 節点番号   X方向荷重    Y方向荷重", vbCrLf)
            For j = 1 To np
                ' Nodes are listed when either load component from tf0 is nonzero.
                If (tf0(2 * j - 1) <> 0 Or tf0(2 * j) <> 0) Then
                    Print(1, Space(2) & CStr(j), tf0(2 * j - 1), tf0(2 * j), vbCrLf)
                End If
            Next
        End If

        'アウトプットファイル出力5---------------------
        Print(1, vbCrLf)
        Print(1, vbCrLf)
        Print(1, SPC(7), "   =========  変       位  ==========" + vbCrLf)
        Print(1, vbCrLf)
        Print(1, vbCrLf)
        Print(1, " 節点            u              v" & Space(1) & "      節点            u               v", vbCrLf)
        ' Displacements are printed two nodes per line in exponent format, read from tu after the
        ' solve.
        For i = 1 To np Step 2
            If i <= np - 1 Then
                Print(1, i, Format(tu(2 * i - 1), "0.0000e+00"), Format(tu(2 * i), "0.0000e+00"), i + 1, Format(tu(2 * i + 1), "0.0000e+00"), Format(tu(2 * i + 2), "0.0000e+00"), vbCrLf)
            Else
                Print(1, i, Format(tu(2 * i - 1), "0.0000e+00"), Format(tu(2 * i), "0.0000e+00"), vbCrLf)
            End If
        Next

        Print(1, vbCrLf)
        Print(1, vbCrLf)
        Print(1, "     ========   節 点 応 力   =========" + vbCrLf)
        Print(1, vbCrLf)
        Print(1, vbCrLf)
        Print(1, "             x方向          ｙ方向        せん断         等価 " + vbCrLf)
        Print(1, " 要素番号        σx           σy           τxy          σe", vbCrLf)
        pai = 3.141593
        ' Stress recovery repeats the B and D construction of fmtk for each element, so both must
        ' be changed together.
        For ie = 1 To ne
            i = ndn(ie, 1)
            j = ndn(ie, 2)
            k = ndn(ie, 3)
            ' ap gathers the element's six displacements in the same order as fmtk's ae.
            ap(1) = tu(2 * i - 1)
            ap(2) = tu(2 * i)
            ap(3) = tu(2 * j - 1)
            ap(4) = tu(2 * j)
            ap(5) = tu(2 * k - 1)
            ap(6) = tu(2 * k)
            'アウトプットファイル出力６---------------------
            x10 = xx(i)
            y10 = yy(i)
            x20 = xx(j)
            y20 = yy(j)
            x30 = xx(k)
            y30 = yy(k)

            m = mm(ie)
            em = ee(m)
            pr = pp(m)
            hk = hh(m)
            det = (x20 - x10) * (y30 - y10) - (y20 - y10) * (x30 - x10)
            area = Math.Abs(det) / 2.0
            If hk <> 0.0 Then area = area * hk
            '------- B行列 b --------------
            b(1, 1) = (y20 - y30) / det
            b(1, 3) = (y30 - y10) / det
            b(1, 5) = (y10 - y20) / det
            b(2, 2) = (x30 - x20) / det
            b(2, 4) = (x10 - x30) / det
            b(2, 6) = (x20 - x10) / det

            For l = 1 To 5 Step 2
                b(3, l) = b(2, l + 1)
                b(3, l + 1) = b(1, l)
            Next

            '    ***** 平面応力状態の時 ******
            If hk <> 0 Then
                a11 = em / (1 - pr * pr)
                a12 = a11 * pr
                coef = 0.5 * em / (1 + pr)
            Else
                '     **** 平面ひずみ状態又は３次元の時 *****
                a11 = em * (1 - pr) / ((1 + pr) * (1 - 2 * pr))
                a12 = em * pr / ((1 + pr) * (1 - 2 * pr))
                coef = 0.5 * em / (1 + pr)
            End If
            '------- D行列 de --------------
            de(1, 1) = a11
            de(1, 2) = a12
            de(2, 1) = a12
            de(2, 2) = a11
            de(3, 3) = coef
            mult(de, b, db, 3, 3, 6)
            wult(b, db, bdb, 6, 3, 6)
            sult(area, bdb, 6)
            '-------- 節点変位 ut  --------
            vult(db, ap, t, 3, 6)
            t11 = t(1)
            t12 = t(2)
            t21 = t(3)
            ' When σx equals σy the principal angle formula would divide by zero, so 45° is used
            ' directly.
            If Math.Abs(t11 - t12) < 1.0E-30 Then
                beta = pai / 4
            Else
                ' The principal direction satisfies tan 2β = 2τxy / (σx - σy).
                theta = 2.0 * t21 / (t11 - t12)
                beta = 0.5 * Math.Atan(theta)
            End If
            a11 = Math.Sin(beta)
            a12 = Math.Cos(beta)
            ' t11p and t22p are the stresses rotated by β, which are the principal stresses. For
            ' example, σx = σy = 50 with τxy = 0 takes the 45° branch: sin = cos = 0.7071, so both
            ' become 50.
            t11p = a12 * a12 * t11 + 2.0 * a12 * a11 * t21 + a11 * a11 * t12
            t22p = a11 * a11 * t11 - 2.0 * a12 * a11 * t21 + a12 * a12 * t12
            ' Plane Mises stress from the principal values, √(s1² + s2² - s1·s2). For example, σx
            ' = 100, σy = 0 and τxy = 0 give β = 0, s1 = 100, s2 = 0 and Mises = 100.
            stress1 = Math.Sqrt((t11p ^ 2.0 + t22p ^ 2.0 - t11p * t22p))
            ' sigma keeps the element values that the node averaging below reads: Mises first,
            ' then σx, σy and τxy.
            sigma(ie, 1) = stress1
            sigma(ie, 2) = t11
            sigma(ie, 3) = t12
            sigma(ie, 4) = t21
            tang = beta * 180.0 / pai
            Print(1, SPC(2), ie, Format(t11, "0.0000e+0"), Format(t12, "0.0000e+0"), Format(t21, "0.0000e+0"), Format(stress1, "0.0000e+0"), vbCrLf)
        Next
        Print(1, vbCrLf)
        Print(1, vbCrLf)
        Print(1, "*************************************************", vbCrLf)
        Print(1, SPC(2), name0, SPC(3), Now & vbCrLf)
        Print(1, "*************************************************", vbCrLf)

        FileClose(1)


        Dim bPath1 As Boolean
        bPath1 = My.Computer.FileSystem.FileExists("c:\Program files\hidemaru\hidemaru.exe")


        'フォルダーのフルパスを求める ドライブを含む部分まで
        Dim ds2 As String
        ds2 = Environ("windir") 'ウィンドーズフォルダーのドライブ
        Dim n As Integer
        n = InStr(ds2, "\", CompareMethod.Binary)
        ds2 = Mid$(ds2, 1, n - 1)

        ' d sums the areas and s the area-weighted stresses at each node.
        Dim d(nmax + 1), s(nmax + 1) As Object
        Dim i1, i2 As Integer
        ' Each of the four stress columns is averaged in turn with the same weights.
        For i1 = 1 To 4
            For i = 1 To np
                d(i) = 0.0
                s(i) = 0.0
            Next i
            For i2 = 1 To ne
                x10 = xx(ndn(i2, 1))
                y10 = yy(ndn(i2, 1))
                x20 = xx(ndn(i2, 2))
                y20 = yy(ndn(i2, 2))
                x30 = xx(ndn(i2, 3))
                y30 = yy(ndn(i2, 3))
                det = (x20 - x10) * (y30 - y10) - (y20 - y10) * (x30 - x10)

                ' The weight is the plain triangle area, without thickness.
                area = Math.Abs(det) / 2.0
                sum = area * sigma(i2, i1)
                For k = 1 To 3
                    kk = ndn(i2, k)
                    d(kk) = d(kk) + area
                    ' Every corner of the element gets the full element area and the weighted
                    ' value, so each node ends up with an area-weighted mean. For example, areas 2
                    ' and 1 carrying 10 and 40 give (20 + 40) / 3 = 20.
                    s(kk) = s(kk) + sum
                Next k
            Next i2

            For i = 1 To np
                s(i) = s(i) / d(i)
                stress(i, i1) = s(i)
            Next i
        Next i1

        '-------------------------
        For i1 = 1 To 4
            ' The search compares magnitudes but keeps the signed value. On ties the lower node
            ' number stays, because the test is strict.
            stressmax(i1) = stress(1, i1)
            stressmaxnode(i1) = 1
            For i = 2 To np
                If Math.Abs(stress(i, i1)) > Math.Abs(stressmax(i1)) Then
                    stressmax(i1) = stress(i, i1)
                    stressmaxnode(i1) = i
                End If
            Next i
        Next i1

        ' Displacement size is the Euclidean length of each node's (u, v). On ties the first node
        ' stays.
        dismax = Math.Sqrt(tu(1) ^ 2 + tu(2) ^ 2)
        dismaxnode = 1
        For i = 2 To np
            If Math.Sqrt(tu(2 * i - 1) ^ 2 + tu(2 * i) ^ 2) > dismax Then
                dismax = Math.Sqrt(tu(2 * i - 1) ^ 2 + tu(2 * i) ^ 2)
                dismaxnode = i
            End If
        Next i
        ToolStripStatusLabel1.Text = " ■最大変位(絶対値)= " & Format(dismax, "0.0000e+00") & " ( 節点番号 " & dismaxnode & " )  ■最大Mises応力= " & Format(stressmax(1), "0.0000e+00") & " ( 節点番号 " & stressmaxnode(1) & " )"

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs)
        Clipboard.SetData(DataFormats.Bitmap, PictureBox1.Image)
    End Sub

    ''' <summary>
    ''' Writes node numbers at fixed screen size. The transform is undone and each position is
    ''' mapped by hand with the same zoom and offset as the mesh.
    ''' </summary>
    Private Sub DrawNodeNumber(g As Graphics)
        Dim i As Integer
        Dim screenX As Single
        Dim screenY As Single

        ' ズームやオフセットがかかっている場合は一旦解除
        Dim oldTransform As Drawing2D.Matrix = g.Transform.Clone()
        g.ResetTransform()

        For i = 1 To np
            ' スクリーン座標に変換
            screenX = xxg(i) * zoomFactor + offset.X
            screenY = yyg(i) * zoomFactor + offset.Y

            ' 描画（固定サイズフォントで、スクリーン上の一定の大きさを保つ）
            If i = stressmaxnode(1) Then
                g.DrawString(Str(i), myfont2, Brushes.Red, screenX, screenY)
            Else
                g.DrawString(Str(i), myfont2, Brushes.Black, screenX, screenY)
            End If

        Next i

        ' 元の変換状態に戻す
        g.Transform = oldTransform
        Exit Sub
    End Sub

    ''' <summary>
    ''' Writes each element number at the element centroid, mapped to screen pixels by hand so the
    ''' text keeps its size under zoom.
    ''' </summary>
    Private Sub DrawElementNumber(g As Graphics)
        Dim i As Integer
        Dim x1 As Single
        Dim y1 As Single
        Dim x2 As Single
        Dim y2 As Single
        Dim x3 As Single
        Dim y3 As Single
        Dim screenX As Single
        Dim screenY As Single

        ' ズームやオフセットがかかっている場合は一旦解除
        Dim oldTransform As Drawing2D.Matrix = g.Transform.Clone()
        g.ResetTransform()

        For i = 1 To ne
            ' 節点座標の取り出し
            x1 = xxg(ndn(i, 1))
            y1 = yyg(ndn(i, 1))
            x2 = xxg(ndn(i, 2))
            y2 = yyg(ndn(i, 2))
            x3 = xxg(ndn(i, 3))
            y3 = yyg(ndn(i, 3))

            ' スクリーン座標に変換
            screenX = (x1 + x2 + x3) / 3 * zoomFactor + offset.X
            screenY = (y1 + y2 + y3) / 3 * zoomFactor + offset.Y

            ' 描画（固定サイズフォントで、スクリーン上の一定の大きさを保つ）
            g.DrawString(Str(i), myfont2, Brushes.SkyBlue, screenX, screenY)

        Next i

        ' 元の変換状態に戻す
        g.Transform = oldTransform
    End Sub

    ''' <summary>
    ''' Reads a model file, resets the per-DOF and per-node arrays, computes the pixel mapping and
    ''' switches to plain mesh display. The file is read in sequence: five counts, the nodes, the
    ''' materials, the elements, the constraints, the loads and finally a title string.
    ''' </summary>
    Private Sub 読み込みToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 読み込みToolStripMenuItem.Click, ToolStripButton1.Click
        Dim ni, nj, nk, i, j, j1, j2 As Integer
        Dim x1, y1, treal1, treal2 As Single


        ' The pattern accepts any extension of the form .da followed by one character.
        OpenFileDialog1.Filter = "データファイル(*.da?)|*.da?"
        If OpenFileDialog1.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        fname = OpenFileDialog1.FileName
        TextBox1.Text = fname

        ' Input reads items delimited by commas, spaces or line ends, so the layout only has to
        ' keep the order of values.
        FileOpen(1, fname, OpenMode.Input)
        Try
            Input(1, np)
            Input(1, nm)
            Input(1, ne)
            Input(1, nb)
            Input(1, nf)

            ' Only the first 2·np entries are cleared. Entries beyond them left from a larger
            ' earlier model are not read, because every loop runs to np2.
            np2 = 2 * np
            For i = 1 To np2
                tf(i) = 0.0
                ifix(i) = 0
                tu(i) = 0.0
                tu0(i) = 0.0
                tf0(i) = 0.0
            Next

            ' The material arrays are cleared up to np, not nm.
            For i = 1 To np
                xx(i) = 0.0
                yy(i) = 0.0
                ee(i) = 0.0
                mm(i) = 0
                pp(i) = 0.0
                hh(i) = 0.0

            Next

            ' Each node line holds its number and x and y. Values are stored by position i, and a
            ' number that does not match i raises a message and breaks into the debugger, then
            ' reading continues.
            For i = 1 To np
                Input(1, j)
                Input(1, x1)
                Input(1, y1)
                xx(i) = x1
                yy(i) = y1
                If xx(j) > xmax Then xmax = xx(j)
                If yy(j) > ymax Then ymax = yy(j)
                If xx(j) < xmin Then xmin = xx(j)
                If yy(j) < ymin Then ymin = yy(j)
                If i <> j Then
                    MessageBox.Show("節点データエラー  節点No= " + CStr(j))
                    Debugger.Break()
                End If
            Next

            dxy = Math.Abs(xmax - ymax)
            If Math.Abs(ymax - ymin) > dxy Then dxy = Math.Abs(ymax - ymin)

            ' Each material line holds its number, E, ν and thickness. The number is read into
            ' mm(i) only to check the order; the element loop then overwrites mm with element
            ' materials.
            For i = 1 To nm
                Input(1, mm(i))
                Input(1, ee(i))
                Input(1, pp(i))
                Input(1, hh(i))
                If mm(i) <> i Then
                    MessageBox.Show(" 材 料データエラー !! --順序がおかしい ??-- ")
                    Debugger.Break()
                End If
            Next
            ' Each element line holds its number, three node numbers and a material number.
            For i = 1 To ne
                Input(1, j)
                Input(1, ni)
                Input(1, nj)
                Input(1, nk)
                Input(1, mm(i))
                ndn(i, 1) = ni
                ndn(i, 2) = nj
                ndn(i, 3) = nk
                If i <> j Then
                    MessageBox.Show(" 要素データエラー !! 順序がおかしい ?? ")
                    Debugger.Break()
                End If
            Next

            ' Each constraint line holds the node, the x flag, the x value, the y flag and the y
            ' value. The values go into tu so that fix1 can impose them, and into tu0 for the
            ' report.
            For i = 1 To nb
                Input(1, j)
                Input(1, j1)
                Input(1, x1)
                Input(1, j2)
                Input(1, y1)
                ' The flags are stored as read. fix1 treats any nonzero as fixed, while the
                ' support symbols are drawn only for a flag of exactly 1.
                ifix(2 * j - 1) = j1
                ifix(2 * j) = j2
                tu(2 * j - 1) = x1
                tu(2 * j) = y1
                tu0(2 * j - 1) = x1
                tu0(2 * j) = y1
                ibound(i) = j 'どの節点が拘束されているか
            Next

            ' Loading data

            If nf <> 0 Then
                ' Each load line holds the node, fx and fy. A later line for the same node
                ' replaces the earlier values instead of adding to them.
                For i = 1 To nf
                    Input(1, j) 'どの節点に荷重がかかっているか
                    Input(1, treal1)
                    Input(1, treal2)
                    ff(i) = j
                    ' tf is the working right-hand side and tf0 the kept copy that each run
                    ' restores it from.
                    tf(2 * j - 1) = treal1
                    tf(2 * j) = treal2
                    tf0(2 * j - 1) = treal1
                    tf0(2 * j) = treal2
                    iload(i) = j
                Next
            End If

            ' The title is read last and is shown in the drawings and the report.
            Input(1, name0)
        Finally
            FileClose(1)
        End Try

        ' scaleset recomputes the bounding box from scratch, replacing the running min and max
        ' updated in the node loop.
        scaleset()

        ' 拡大して縮小してます。
        For i = 1 To np
            ' xxg and yyg are the zoom-1 pixel positions used by every drawing routine.
            xxg(i) = sx * xx(i) + xoff
            yyg(i) = sy * yy(i) + yoff
        Next i
        ToolStripStatusLabel1.Text = " ■総節点数= " & Format(np, "#####") & "  , 総要素数= " & Format(ne, "####")
        解析ToolStripMenuItem.Enabled = True
        表示ToolStripMenuItem.Enabled = True
        ToolStripButton2.Enabled = True
        ' After a load the view shows the mesh with supports and loads but no numbers.
        DrawMode = 1
        PictureBox1.Invalidate()

        Exit Sub
    End Sub
    ''' <summary>
    ''' Maps the model's bounding box into the middle 76% of the picture box with equal x and y
    ''' scales, y pointing up, then shrinks the result to 90%.
    ''' </summary>
    Private Sub scaleset()
        Dim i As Integer
        Dim xx0, yy0, xx1, yy1 As Single

        ' The extremes start at ±1e20 so that the first node replaces them.
        xmax = -1.0E+20
        xmin = 1.0E+20
        ymax = -1.0E+20
        ymin = 1.0E+20

        For i = 1 To np
            If xx(i) > xmax Then xmax = xx(i)
            If yy(i) > ymax Then ymax = yy(i)
            If xx(i) < xmin Then xmin = xx(i)
            If yy(i) < ymin Then ymin = yy(i)
        Next i
        ' A zero extent on one axis is widened slightly to avoid dividing by zero. Because of
        ' ElseIf, only the y axis is widened when both extents are zero.
        If ymax - ymin = 0 Then
            ymax = ymin + 1.0E-9
        ElseIf xmax - xmin = 0 Then
            xmax = xmin + 1.0E-9
        End If

        dxy = Math.Abs(xmax - xmin)
        If Math.Abs(ymax - ymin) > dxy Then dxy = Math.Abs(ymax - ymin)

        ' The target area runs from 12% to 88% of the box in each direction.
        xx0 = 0.12 * PictureBox1.Width
        yy0 = 0.12 * PictureBox1.Height
        xx1 = 0.88 * PictureBox1.Width
        yy1 = 0.88 * PictureBox1.Height
        ' These map xmin to xx0 and xmax to xx1, and ymin to the bottom yy1 and ymax to the top
        ' yy0, so sy is negative. For example, width 500 and x from 0 to 10 give sx = 38 and xoff
        ' = 60.
        sx = (xx1 - xx0) / (xmax - xmin)
        xoff = (xx0 * xmax - xx1 * xmin) / (xmax - xmin)
        sy = (yy0 - yy1) / (ymax - ymin)
        yoff = (yy1 * ymax - yy0 * ymin) / (ymax - ymin)
        ' The smaller magnitude wins so that the model fits both ways, and the other axis is
        ' centred. For example, |sx| = 38 with sy = -60.8 over y from 0 to 5 on a 400-pixel height
        ' gives sy = -38 and yoff = 295.
        If Math.Abs(sx) < Math.Abs(sy) Then
            If sy < 0 Then sy = -Math.Abs(sx)
            If sy > 0 Then sy = Math.Abs(sx)
            yoff = (yy0 + yy1) / 2 - sy * (ymax + ymin) / 2
        End If
        If Math.Abs(sy) < Math.Abs(sx) Then
            If sx < 0 Then sx = -Math.Abs(sy)
            If sx > 0 Then sx = Math.Abs(sy)
            xoff = (xx0 + xx1) / 2 - sx * (xmax + xmin) / 2
        End If
        ' The offsets are not recomputed after this, so the shrink is toward the pixel where the
        ' model origin lands.
        sx = 0.9 * sx
        sy = 0.9 * sy
        Exit Sub
    End Sub

    ''' <summary>
    ''' Draws red triangles for constrained directions and blue arrows for loads, in world pixels
    ''' under the zoom transform, so their size changes with zoom.
    ''' </summary>
    Private Sub DrawBoundaryCondition(g As Graphics)
        Dim i, ni, n1, n2 As Integer
        Dim tx, ty, snorm, x, y, x1, x2, x3, y1, y2, y3, ang As Single

        ' Half-angle of each support triangle.
        Const zangle As Double = 20 * Math.PI / 180 ' 20度（ラジアン）
        ' Support triangles are 1.2% of the picture width long, so they do not depend on the model
        ' size.
        Dim aratio As Single = 0.012 * PictureBox1.Width
        Dim x_1, y_1, x_2, y_2 As Single

        ' 固定端
        For i = 1 To nb
            ' The flags are looked up through the node number listed in ibound.
            ni = ibound(i)
            x = xxg(ni)
            y = yyg(ni)
            n1 = ifix(2 * ibound(i) - 1)
            n2 = ifix(2 * ibound(i))

            ' For an x constraint the triangle opens to the left with its tip on the node.
            If n1 = 1 Then
                x_1 = x - aratio * Math.Cos(zangle)
                y_1 = y + aratio * Math.Sin(zangle)
                x_2 = x - aratio * Math.Cos(zangle)
                y_2 = y - aratio * Math.Sin(zangle)
                g.DrawLine(Pens.Red, x, y, x_1, y_1)
                g.DrawLine(Pens.Red, x_1, y_1, x_2, y_2)
                g.DrawLine(Pens.Red, x_2, y_2, x, y)
            End If

            ' For a y constraint the triangle opens downward on screen (larger y) with its tip on
            ' the node.
            If n2 = 1 Then
                x_1 = x + aratio * Math.Sin(zangle)
                y_1 = y + aratio * Math.Cos(zangle)
                x_2 = x - aratio * Math.Sin(zangle)
                y_2 = y + aratio * Math.Cos(zangle)
                g.DrawLine(Pens.Red, x, y, x_1, y_1)
                g.DrawLine(Pens.Red, x_1, y_1, x_2, y_2)
                g.DrawLine(Pens.Red, x_2, y_2, x, y)
            End If

        Next i

        ' The largest load gets an arrow 4% of the width long, and the others are scaled in
        ' proportion to their magnitude.
        Dim sarrow As Single = 0.04 * PictureBox1.Width
        Dim tu_max As Single = 0.0
        Dim tn_max As Single
        Dim arrowlength As Single
        ' The first pass finds the largest load magnitude so that the second pass can scale
        ' against it.
        For i = 1 To nf
            tx = tf0(2 * iload(i) - 1)
            ty = tf0(2 * iload(i))
            tn_max = Math.Sqrt(tx * tx + ty * ty)
            If tn_max > tu_max Then tu_max = tn_max
        Next i

        ' ゼロ割を回避（Loadingの関係でゼロの時がある）
        If tu_max = 0 Then Exit Sub

        For i = 1 To nf
            x = xxg(iload(i))
            y = yyg(iload(i))
            tx = tf0(2 * iload(i) - 1)
            ty = tf0(2 * iload(i))
            snorm = Math.Sqrt(tx * tx + ty * ty)
            If snorm <> 0 Then
                ' For example, loads of 10 and 5 with sarrow = 40 give arrows of 40 and 20 pixels.
                arrowlength = sarrow * snorm / tu_max
                x2 = x + arrowlength * tx / snorm
                ' Screen y grows downward, so the y component is subtracted to draw a positive
                ' load upward.
                y2 = y - arrowlength * ty / snorm
                ' Negating atan2 gives the arrow's direction in screen space, where y is flipped.
                ang = -Math.Atan2(ty, tx)
                ' The two head strokes are 35% of the arrow length, set at ±15° around the
                ' reversed direction from the tip.
                x3 = x2 - 0.35 * arrowlength * Math.Cos(ang + 15 * Math.PI / 180)
                y3 = y2 - 0.35 * arrowlength * Math.Sin(ang + 15 * Math.PI / 180)
                x1 = x2 - 0.35 * arrowlength * Math.Cos(ang - 15 * Math.PI / 180)
                y1 = y2 - 0.35 * arrowlength * Math.Sin(ang - 15 * Math.PI / 180)
                g.DrawLine(Pens.Blue, x, y, x2, y2)
                g.DrawLine(Pens.Blue, x2, y2, x3, y3)
                g.DrawLine(Pens.Blue, x2, y2, x1, y1)
            End If

        Next i
    End Sub

    ''' <summary>
    ''' End stops the whole application at once, without running form-closing events.
    ''' </summary>
    Private Sub 終了ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 終了ToolStripMenuItem.Click
        End
    End Sub

    ''' <summary>
    ''' The order is required. alloc rebuilds io, which fix1 shortens. fmtk needs lo. fix1 needs the
    ''' unfactored tk. skyline1 overwrites tk and tf, so tf is first set again from the loads kept
    ''' in tf0. Output1 reads the solution in tu.
    ''' </summary>
    Private Sub 実行ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 実行ToolStripMenuItem.Click, ToolStripButton2.Click
        Dim i As Integer
        ' The loads are restored from tf0 because fix1 and skyline1 overwrite tf on every run.
        For i = 1 To np2
            tf(i) = tf0(i)
        Next
        alloc()
        ' alloc has reported a profile too long for the solver, so nothing is assembled.
        If lo(np2) > 500000 Then Exit Sub
        ' The remaining steps assume alloc filled io and lo for the current np2.
        fmtk()
        fix1()
        skyline1()
        Output1()
        解析ToolStripMenuItem.Enabled = False
        表示ToolStripMenuItem.Enabled = True
        ' The analysis menu is disabled after a run, so another run needs a new file load.
        MessageBox.Show("FEM解析が完了しました。", "解析完了", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub 番号表示なしToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 番号表示なしToolStripMenuItem.Click
        DrawMode = 4
        PictureBox1.Invalidate()
    End Sub

    Private Sub 節点要素番号表示ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 節点要素番号表示ToolStripMenuItem.Click
        DrawMode = 5
        PictureBox1.Invalidate()
    End Sub
    ''' <summary>
    ''' Fills each triangle with bands of a 256-colour scale by linear interpolation of the node
    ''' stresses in the chosen column, then draws a legend and updates the status bar with that
    ''' column's maximum.
    ''' </summary>
    Private Sub ContourMap(g As Graphics)
        Dim i, n As Integer
        Dim stressmin, stressmax1, dstress, stressaa As Single
        Dim stressdd, stressdb As Single
        Dim x1, y1, x2, y2, x3, y3, xx(3, 5), y4, x4, y5, sf, sd As Single
        Dim lw As Integer
        Dim i1, flag, j, k, m, j1, j2, j3, jj, k1 As Integer
        Dim plist() As Point
        ' Brushes 1..256 run from blue through cyan, green and yellow to red, in four ramps of 64
        ' that each change one channel by 4 per step. Index 0 is never created.
        Dim bns() As Brush = New Brush(256) {}
        Dim mstr As String = ""
        Dim x5, x6, x7, y7, wr, vr, pxmin, pymin, pxmax, pymax, pxmax2, pymax2 As Single
        ' n is the number of colour bands. lw = 64 brushes per ramp and band = 4 is the channel
        ' step.
        n = 256
        lw = n / 4
        Dim band As Integer = n / lw
        For i = 1 To lw
            bns(i) = New SolidBrush(Color.FromArgb(255, 0, (i - 1) * band, 255))
            bns(i + lw) = New SolidBrush(Color.FromArgb(255, 0, 255, 255 - (i - 1) * band))
            bns(i + 2 * lw) = New SolidBrush(Color.FromArgb(255, (i - 1) * band, 255, 0))
            bns(i + 3 * lw) = New SolidBrush(Color.FromArgb(255, 255, 255 - (i - 1) * band, 0))
        Next
        ' stresslabel picks the column: 1 Mises, 2 σx, 3 σy or 4 τxy.
        i1 = stresslabel
        g.Clear(Color.White)

        ' The range over all nodes sets the band width.
        stressmax1 = stress(1, i1)
        stressmin = stress(1, i1)

        For k = 2 To np
            If stress(k, i1) >= stressmax1 Then stressmax1 = stress(k, i1)
            If stress(k, i1) <= stressmin Then stressmin = stress(k, i1)
        Next
        ' Each band covers 1/256 of the range.
        dstress = (stressmax1 - stressmin) / n
        ' If the range is too small to divide, the brushes are released and the mode falls back to
        ' the plain mesh for later repaints.
        If Math.Abs(dstress) < 1.0E-4 Then
            MessageBox.Show("Uniform color !! ( We have no need to plot contourmap. )")
            DrawMode = 1
            For i = 1 To n
                bns(i).Dispose()
            Next
            Exit Sub
        End If

        ' Each triangle is filled once in the colour of its lowest corner, then overpainted band
        ' by band with the parts above each level.
        For jj = 1 To ne
            i = ndn(jj, 1)
            j = ndn(jj, 2)
            k = ndn(jj, 3)
            ' Three compare-and-swap steps sort the corners so that stress(i) <= stress(j) <=
            ' stress(k).
            If stress(i, i1) > stress(j, i1) Then
                m = j
                j = i
                i = m
            End If
            If stress(j, i1) > stress(k, i1) Then
                m = k
                k = j
                j = m
            End If
            If stress(i, i1) > stress(j, i1) Then
                m = j
                j = i
                i = m
            End If
            ' j1 and j2 are the band indices of the lowest and highest corners, counted from zero
            ' at stressmin.
            j1 = Int((stress(i, i1) - stressmin) / dstress)
            j2 = Int((stress(k, i1) - stressmin) / dstress)
            j3 = j1 + 1
            ' A triangle whose lowest corner already holds the maximum is band n + 1, held at n.
            If j3 = n + 1 Then j3 = n
            x1 = xxg(i)
            y1 = yyg(i)
            x2 = xxg(j)
            y2 = yyg(j)
            x3 = xxg(k)
            y3 = yyg(k)
            ' Single pixel values are rounded to whole pixels when the Points are built.
            plist = New Point() {New Point(x1, y1), New Point(x2, y2), New Point(x3, y3)}
            g.FillPolygon(bns(j3), plist)
            ' A triangle whose corners are all equal keeps its single fill.
            If stress(i, i1) <> stress(k, i1) Then
                ' Each band boundary crossed inside the triangle adds a polygon covering the part
                ' at or above that level, in the next colour.
                For k1 = j1 + 1 To j2
                    j3 = j3 + 1
                    If j3 = n + 1 Then
                        j3 = n
                    End If
                    ' x6 is the stress value of this band boundary.
                    x6 = k1 * dstress + stressmin
                    ' The level cuts the long edge i–k at fraction wr from i. For example,
                    ' stresses 0, 5 and 10 with band width 1 and level 1 give wr = 0.1.
                    wr = (x6 - stress(i, i1)) / (stress(k, i1) - stress(i, i1))
                    vr = 1.0 - wr
                    x4 = wr * xxg(k) + vr * xxg(i)
                    y4 = wr * yyg(k) + vr * yyg(i)
                    ' If the middle corner is at or above the level, the second cut lies on edge
                    ' i–j and the region above is a four-sided polygon through j and k. Otherwise
                    ' it lies on edge j–k and the region is a triangle at k.
                    If stress(j, i1) >= x6 Then
                        wr = (x6 - stress(i, i1)) / (stress(j, i1) - stress(i, i1))
                        vr = 1.0 - wr
                        x5 = wr * xxg(j) + vr * xxg(i)
                        y5 = wr * yyg(j) + vr * yyg(i)
                        flag = 4
                        xx(1, 1) = x4
                        xx(2, 1) = y4
                        xx(1, 2) = x5
                        xx(2, 2) = y5
                        xx(1, 3) = xxg(j)
                        xx(2, 3) = yyg(j)
                        xx(1, 4) = xxg(k)
                        xx(2, 4) = yyg(k)
                    Else

                        ' For example, with stresses 0, 5 and 10 the level 6 cuts j–k at wr = (6 -
                        ' 5) / 5 = 0.2.
                        wr = (x6 - stress(j, i1)) / (stress(k, i1) - stress(j, i1))
                        vr = 1.0 - wr
                        x5 = wr * xxg(k) + vr * xxg(j)
                        y5 = wr * yyg(k) + vr * yyg(j)
                        flag = 3
                        xx(1, 1) = x4
                        xx(2, 1) = y4
                        xx(1, 2) = x5
                        xx(2, 2) = y5
                        xx(1, 3) = xxg(k)
                        xx(2, 3) = yyg(k)
                    End If

                    ' The cut points and corners are copied out of the local xx buffer, which
                    ' hides the node coordinate array of the same name inside this routine.
                    pxmin = xx(1, 1)
                    pymin = xx(2, 1)
                    pxmax = xx(1, 2)
                    pymax = xx(2, 2)
                    pxmax2 = xx(1, 3)
                    pymax2 = xx(2, 3)
                    If flag = 4 Then
                        x7 = xx(1, 4)
                        y7 = xx(2, 4)
                    End If
                    If flag = 3 Then
                        plist = New Point() {New Point(pxmin, pymin), New Point(pxmax, pymax), New Point(pxmax2, pymax2)}
                        g.FillPolygon(bns(j3), plist)
                    End If
                    If flag = 4 Then
                        plist = New Point() {New Point(pxmin, pymin), New Point(pxmax, pymax), New Point(pxmax2, pymax2), New Point(x7, y7)}
                        g.FillPolygon(bns(j3), plist)
                    End If
                Next
            End If
        Next
        ' Legend swatches are 1/50 of the width wide and 1/20 of the height tall, in a column
        ' starting at 88% across and 25% down.
        sf = PictureBox1.Width / 50
        sd = PictureBox1.Height / 2 / 10
        stressaa = 0.88 * PictureBox1.Width
        stressdd = 0.25 * PictureBox1.Height
        x5 = stressaa
        y5 = stressdd
        ' The legend runs from the top value down. Each swatch steps down about a tenth of the
        ' palette, and each label drops by 25.6 bands' worth of stress.
        stressdb = stressmax1
        For i = n To 1 Step -(n + 1) / 10
            x2 = x5 + sf
            y2 = y5
            x3 = x5 + sf
            y3 = y5 + sd
            x4 = x5
            y4 = y5 + sd
            plist = New Point() {New Point(x5, y5), New Point(x2, y2), New Point(x3, y3), New Point(x4, y4)}
            g.FillPolygon(bns(i), plist)
            g.DrawString(Format(stressdb, "0.000e+00"), myfont2, Brushes.Black, x2, y2)
            y5 = y5 + sd
            stressdb = stressdb - (n / 10) * dstress
        Next
        ' A final label marks the bottom of the last swatch.
        g.DrawString(Format(stressdb, "0.000e+00"), myfont2, Brushes.Black, x2, y5)
        y5 = y5 + 2 * sd
        If stresslabel = 1 Then
            mstr = "Mises"
        End If
        If stresslabel = 2 Then
            mstr = "Sigma_x"
        End If
        If stresslabel = 3 Then
            mstr = "Sigma_y"
        End If
        If stresslabel = 4 Then
            mstr = "Tau_xy"
        End If
        g.DrawString(mstr, myfont1, Brushes.Black, x5, y5 - 0.6 * sd)
        ' The brushes are created on every repaint, so they are released here each time.
        For i = 1 To n
            bns(i).Dispose()
        Next
        ' The status bar reports the maximum magnitude for the displayed column, as found in
        ' Output1.
        ToolStripStatusLabel1.Text = " ■最大変位(絶対値)= " & Format(dismax, "0.0000e+00") & " ( 節点番号 " & dismaxnode & " ) ■最大応力 ( " + mstr + " ) = " & Format(stressmax(stresslabel), "0.0000e+00") & " ( 節点番号 " & stressmaxnode(stresslabel) & " )"
    End Sub

    ''' <summary>
    ''' Copies the current view, with pan and zoom as shown, to the clipboard as a bitmap.
    ''' </summary>
    Private Sub コピーToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles コピーToolStripMenuItem.Click, ToolStripButton3.Click
        ' The picture is drawn only in the Paint handler, so it is drawn once more into bmp.
        bmp = New Bitmap(PictureBox1.Width, PictureBox1.Height)
        PictureBox1.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        ' The bitmap is set as the box's Image before copying, and it stays set afterwards.
        PictureBox1.Image = bmp
        Clipboard.SetData(DataFormats.Bitmap, PictureBox1.Image)
    End Sub

    ''' <summary>
    ''' Choosing a stress switches to contour mode with its column; the repaint then draws the
    ''' contour map and the label of the picked node.
    ''' </summary>
    Private Sub MisesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MisesToolStripMenuItem.Click
        DrawMode = 6
        stresslabel = 1
        PictureBox1.Invalidate()
    End Sub

    Private Sub SigmaxToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SigmaxToolStripMenuItem.Click
        DrawMode = 6
        stresslabel = 2
        PictureBox1.Invalidate()
    End Sub

    Private Sub SigmayToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SigmayToolStripMenuItem.Click
        DrawMode = 6
        stresslabel = 3
        PictureBox1.Invalidate()
    End Sub

    Private Sub TauxyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TauxyToolStripMenuItem.Click
        DrawMode = 6
        stresslabel = 4
        PictureBox1.Invalidate()
    End Sub

    Private Sub 変形図ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 変形図ToolStripMenuItem.Click

    End Sub

    Private Sub VersionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VersionToolStripMenuItem.Click
        Form2.Show()
    End Sub

    ''' <summary>
    ''' Mode 1 shows mesh, supports and loads, and mode 2 adds node and element numbers.
    ''' </summary>
    Private Sub 番号なしToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 番号なしToolStripMenuItem.Click
        DrawMode = 1
        PictureBox1.Invalidate()
    End Sub

    Private Sub 番号ありToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 番号ありToolStripMenuItem.Click
        DrawMode = 2
        PictureBox1.Invalidate()
    End Sub


    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs)

    End Sub

    Private Sub ToolStripStatusLabel1_Click(sender As Object, e As EventArgs) Handles ToolStripStatusLabel1.Click

    End Sub

    ''' <summary>
    ''' The wheel handler is attached in code because the designer offers no Handles clause for
    ''' PictureBox.MouseWheel.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 背景を白に
        PictureBox1.BackColor = Color.White

        ' ダブルバッファリングを有効にしてちらつきを防ぐ
        Me.DoubleBuffered = True

        ' ホイールイベントを登録
        AddHandler PictureBox1.MouseWheel, AddressOf PictureBox1_MouseWheel

        ' Forces a first repaint; with DrawMode 0 nothing is drawn until a file is loaded.
        PictureBox1.Invalidate()

    End Sub
    ''' <summary>
    ''' Zooms by a factor of 1.1 per wheel notch around the cursor, keeping the world point under
    ''' the cursor fixed.
    ''' </summary>
    Private Sub PictureBox1_MouseWheel(sender As Object, e As MouseEventArgs)
        Dim oldZoom As Single = zoomFactor

        ' ホイールの上下でズームイン/アウト
        If e.Delta > 0 Then
            zoomFactor *= 1.1F
        Else
            zoomFactor /= 1.1F
        End If

        ' マウス位置の座標（ズーム前のローカル座標）
        Dim cx = e.X
        Dim cy = e.Y

        ' ズーム後に同じ点がカーソルの位置に来るように、オフセットを調整
        Dim localX = (cx - offset.X) / oldZoom
        Dim localY = (cy - offset.Y) / oldZoom

        ' The world point under the cursor is found with the old zoom and placed back under the
        ' cursor with the new one. For example, the cursor at (100, 50) with offset 0 and zoom 1
        ' becomes offset (-10, -5) at zoom 1.1.
        offset.X = cx - localX * zoomFactor
        offset.Y = cy - localY * zoomFactor

        PictureBox1.Invalidate()
    End Sub

    ''' <summary>
    ''' A left button starts panning and a right button starts a selection rectangle; MouseUp ends
    ''' whichever was started.
    ''' </summary>
    Private Sub PictureBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseDown
        If e.Button = MouseButtons.Left Then
            ' 左ドラッグ：移動
            isDragging = True
            dragStart = e.Location
        ElseIf e.Button = MouseButtons.Right Then
            ' 右ドラッグ：範囲選択
            isSelecting = True
            selectStart = e.Location
            selectEnd = e.Location
        End If
    End Sub

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        If isDragging Then
            ' Panning adds the movement since the last event, and dragStart is moved up each time
            ' so the steps are not counted twice.
            offset.X += e.X - dragStart.X
            offset.Y += e.Y - dragStart.Y
            dragStart = e.Location
            PictureBox1.Invalidate()
        ElseIf isSelecting Then
            selectEnd = e.Location
            PictureBox1.Invalidate()
        End If
        ' The nearest node is looked up on every move, even without a button pressed, so the
        ' stress label follows the cursor in contour mode.
        FindNearestNode(e.X, e.Y)
        PictureBox1.Invalidate()

    End Sub

    ''' <summary>
    ''' Ends the pan or the selection. Ending a selection clears selectedNodes and repaints without
    ''' the rectangle.
    ''' </summary>
    Private Sub PictureBox1_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseUp
        If isDragging Then
            isDragging = False
        ElseIf isSelecting Then
            isSelecting = False
            selectedNodes.Clear()

            PictureBox1.Invalidate()
        End If
    End Sub
    ' ==== ダブル・クリックした場合には ズーム、オフセットをもとに戻す。
    Private Sub PictureBox1_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox1.DoubleClick
        ' Zoom 1 and offset 0 bring back the plain mapping set by scaleset.
        zoomFactor = 1.0
        offset = New PointF(0, 0)
        PictureBox1.Invalidate()
    End Sub

    ' ==== マウス位置に最も近い節点を pickedNode に設定 ====
    Private Sub FindNearestNode(ByVal mx As Integer, ByVal my As Integer)
        ' -1 means no node is in reach, and DrawStressLabel then draws nothing.
        pickedNode = -1
        Dim i As Integer
        Dim minDist As Double = 100 ' 判定範囲（スクリーン距離の２乗）
        For i = 1 To np
            Dim screenX As Single = xxg(i) * zoomFactor + offset.X
            Dim screenY As Single = yyg(i) * zoomFactor + offset.Y

            ' マウス位置との距離を計算（スクリーン座標系）
            Dim d As Single = CSng(((mx - screenX) ^ 2) + ((my - screenY) ^ 2))
            ' The limit starts at 100, a 10-pixel radius squared, and shrinks to the best distance
            ' found, so the closest node in reach wins. On ties the lower number stays.
            If d < minDist Then
                pickedNode = i
                minDist = d
            End If
        Next i
    End Sub


    ''' <summary>
    ''' On resize the mapping is rebuilt for the new box size and the node pixel positions are
    ''' recomputed; zoom and pan are left as they were.
    ''' </summary>
    Private Sub Form1_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Dim i As Integer
        scaleset()
        For i = 1 To np
            xxg(i) = xx(i) * sx + xoff
            yyg(i) = yy(i) * sy + yoff
        Next i
        PictureBox1.Invalidate()

    End Sub
End Class
