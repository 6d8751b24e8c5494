Imports synoBex
Imports PF = synoBex.Tests.PlfsimFiles

''' <summary>The pla/plfsim jobs on PlfsimFiles' structure; edges as "low-high" vertex pairs.</summary>
<Collection("UI")>
Public Class PlfsimTests

    ''' <summary>
    ''' Returns the project's My.Forms default instances, so a reference such as Forms.Form_Results
    ''' reaches the same window object that the main form fills.
    ''' </summary>
    Private Shared Function Forms() As Global.synoBex.My.MyProject.MyForms
        Return Global.synoBex.My.MyProject.Forms
    End Function

    ''' <summary>
    ''' Lists the edges of group g, sorted, as "low-high" vertex pairs. Each edge is two consecutive
    ''' entries in pla_arrEdges. EdgeEnde is the index of the last pair's first entry, which is why
    ''' the loop reads e + 1.
    ''' </summary>
    Private Shared Function Edges(f As Form1, g As Integer) As List(Of String)
        Dim l As New List(Of String)
        For e As Integer = f.pla_arrGroups(g).EdgeStart To f.pla_arrGroups(g).EdgeEnde Step 2
            ' The edge entries are offsets into the xyz vertex array, three floats per vertex, so
            ' dividing by 3 gives the vertex number. For example, entries 9 and 12 give vertices 3
            ' and 4.
            Dim a As Integer = f.pla_arrEdges(e) \ 3, b As Integer = f.pla_arrEdges(e + 1) \ 3
            ' Putting the smaller number first and sorting afterwards makes the result independent
            ' of edge direction and storage order.
            l.Add(Math.Min(a, b) & "-" & Math.Max(a, b))
        Next
        l.Sort()
        Return l
    End Function

    Private Shared Function Names(f As Form1) As String
        Return String.Join(",", f.pla_arrResults.Select(Function(r) r.Name))
    End Function

    ''' <summary>
    ''' Presses Apply in the changes window. The edit-mode tests call this after flagging or
    ''' picking, then read the arrays it has rewritten.
    ''' </summary>
    Private Shared Sub Apply()
        Forms.Form_ChangesAccept.CB_Apply.PerformClick()
    End Sub

    ''' <summary>Selects an edit-mode entity and presses Delete, which flags it.</summary>
    Private Shared Sub Flag(f As Form1, iEntity As Integer)
        ' Setting Selected directly means the Delete key handler acts on exactly this one entity,
        ' with no screen pick involved.
        f.VP.Entities(iEntity).Selected = True
        PF.Raise(f, "VP_KeyDown", New KeyEventArgs(Keys.Delete))
    End Sub

    ''' <summary>Unticks a part in the Groups window as a click on its tick box does.</summary>
    Private Shared Sub Untick(iRow As Integer)
        Dim g = Forms.Form_Groups
        ' CurrentCell has to be set and the cell put into edit mode first. Only then is
        ' EditingCellFormattedValue accepted and seen by the handler as the new tick state.
        g.DG_Groups.CurrentCell = g.DG_Groups.Rows(iRow).Cells(0)
        g.DG_Groups.BeginEdit(False)
        CType(g.DG_Groups.CurrentCell, DataGridViewCheckBoxCell).EditingCellFormattedValue = False
        ' The private CellContentClick handler is invoked by reflection because the grid raises
        ' that event only for real mouse clicks.
        g.GetType().GetMethod("DG_Groups_CellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(g, {g.DG_Groups, New DataGridViewCellEventArgs(0, iRow)})
    End Sub

    <Fact>
    Public Sub PlaShowsGroupsResultsBeamsAndEdges_AndSaveConvertsIt()
        Dim s As String = PF.WritePla(App.TempDir())
        Dim f As Form1 = App.Start()
        PF.German(Sub() f.plfall_Oeffnen(s, False))
        Assert.Equal(Form1.eDisplaymode.pla, f.plfall_iDisplayMode)
        ' The vertex array holds three floats per vertex, so 3 * 8 + 2 is the z of vertex 8.
        Assert.Equal(-50.5F, f.pla_arrVertices(3 * 8 + 2))
        Assert.Equal({"Mesh", "Mesh", "Bar", "Bar"}, f.VP.Entities.Select(Function(e) e.GetType().Name))
        ' Group 0's six edges, both here and in the converted model checked later, run around the
        ' 3-by-2 vertex grid 0..5.
        Assert.Equal({"0-1", "0-3", "1-2", "2-5", "3-4", "4-5"}, Edges(f, 0))
        Assert.Equal(3, Forms.Form_Results.DG_Results.Rows.Count)
        ' Result 1 moves vertex 3 by 0.5 of its largest 0.75 in y, times the amplification.
        f.plfsim_ResultClicked(1)
        Dim m = CType(f.VP.Entities(0), devDept.Eyeshot.Entities.Mesh)
        ' Compared to three decimal places.
        Assert.Equal(f.plfsim_sngAmplification * 0.5 / 0.75, m.Vertices(2).Y, 3)
        ' Save writes the .plfsim (as on the command line) and leaves the .pla as it was.
        Dim sPla As String = File.ReadAllText(s)
        f.pla_bAutoSaveMode = True
        PF.German(Sub() f.TSMSide_Save.PerformClick())
        ' Comparing the whole text makes any rewrite of the .pla fail, even one with the same
        ' content structure.
        Assert.Equal(sPla, File.ReadAllText(s))
        Assert.True(File.Exists(Path.ChangeExtension(s, ".plfsim")))
        Assert.Equal(Form1.eDisplaymode.plfsim, f.plfall_iDisplayMode)
    End Sub

    <Fact>
    Public Sub PlaOnTheCommandLineIsConvertedToPlfsim()
        Dim s As String = PF.WritePla(App.TempDir())
        ' f is assigned inside the lambda, which captures this local, so it is declared first.
        Dim f As Form1 = Nothing
        PF.German(Sub() f = App.Open(s))
        Assert.Equal(Path.ChangeExtension(s, ".plfsim"), f.plfall_sModelFile)
        Assert.Equal("Eigengewicht,50 Hz,120 Hz", Names(f))
        Assert.True(f.pla_arrResults(0).isStatic)
        Assert.Equal({False, False, True}, f.pla_arrGroups.Select(Function(g) g.isBeams))
        ' Each beam became a six-sided tube of 12 triangles; its two open ends got rings.
        Assert.Equal(2 * 12, (f.pla_arrGroups(2).TriangleEnde - f.pla_arrGroups(2).TriangleStart) \ 3 + 1)
        ' EdgeEnde - EdgeStart + 2 is the number of edge-list entries, two per edge, as the loop
        ' in Edges shows.
        Assert.Equal(2 * 12, f.pla_arrGroups(2).EdgeEnde - f.pla_arrGroups(2).EdgeStart + 2)
        Assert.Equal({"0-1", "0-3", "1-2", "2-5", "3-4", "4-5"}, Edges(f, 0))
        Assert.Equal({"3-4", "3-6", "4-7", "6-7"}, Edges(f, 1))
        ' Only the extension is swapped, not a ".pla" in a folder name.
        Dim u As String = PF.WritePla(Directory.CreateDirectory(Path.Combine(App.TempDir(), "Versuch.plan")).FullName)
        PF.German(Sub() f.plfall_Oeffnen(u, True))
        Assert.Equal(Path.ChangeExtension(u, ".plfsim"), f.plfall_sModelFile)
    End Sub

    <Fact>
    Public Sub PlfsimOpensWithWindowsAndStatusText()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        ' The result name cell carries a leading space.
        Assert.Equal(" 50 Hz", Forms.Form_Results.DG_Results.Rows(1).Cells(0).Value)
        Assert.Equal("Balken", Forms.Form_Groups.DG_Groups.Rows(2).Cells(1).Value)
        ' 82 is also the per-result block size used below in the result and stress arrays (3 * 82
        ' and 82).
        Assert.Matches("\(82 \w+, 30 \w+, 10 \w+\)", f.StatusText)
        Assert.Equal(2 * 12, f.pla_arrGroups(2).EdgeEnde - f.pla_arrGroups(2).EdgeStart + 2)
        f.plfsim_bAutomaticOpenWithMeshDecimation = True
        Try
            f.plfall_Oeffnen(f.plfall_sModelFile, False)
        Finally
            f.plfsim_bAutomaticOpenWithMeshDecimation = False
        End Try
        Assert.Contains("%", f.StatusText)
        Assert.False(f.TSMSide_Save.Enabled)
    End Sub

    <Fact>
    Public Sub ColourTogglesAndEdgesOfHiddenParts()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        f.TSM_plfsim_FiniteElementColorsStress.PerformClick()
        ' VB's And on Booleans evaluates both operands, so both flags must be true.
        Assert.True(f.plfsim_bShowStress And f.plfsim_FEColors)
        f.TSM_plfsim_FiniteElementColorsOff.PerformClick()
        ' Part colours: the first group at 0, the last at 1.
        Assert.Equal({0.0F, 1.0F}, {f.plfsim_VBOTextureCoords(0), f.plfsim_VBOTextureCoords(3 * 6)})
        f.plfsim_bShowEdgesofHiddenParts = True
        f.pla_arrGroups(1).bShow = False
        ' The flag was set to True just before, so this click turns hidden-part edges off. The
        ' second click below turns them back on.
        f.TSM_plfsim_ShowEdgesofHiddenParts.PerformClick()
        ' Wand's first edge (vertices 3-4) is at floats 36..41; it is gone once hidden edges are off.
        Assert.Equal(0.0F, f.plfsim_VBOUndeformedLines(36 + 3))
        f.TSM_plfsim_ShowEdgesofHiddenParts.PerformClick()
        Assert.Equal(100.0F, f.plfsim_VBOUndeformedLines(36 + 3))
    End Sub

    <Fact>
    Public Sub OneGroupGetsAPartColour()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir(), bOneGroup:=True))
        f.TSM_plfsim_FiniteElementColorsOff.PerformClick()
        ' With a single group the part colour must still be a number, never NaN.
        Assert.DoesNotContain(f.plfsim_VBOTextureCoords, Function(x) Single.IsNaN(x))
    End Sub

    <Fact>
    Public Sub ResultRowShowsTheResult_AndUntickingHidesThePart()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        Dim r = Forms.Form_Results
        ' The private CellClick handler is called with row 2, which selects result 2.
        r.GetType().GetMethod("DG_Results_CellClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(r, {r.DG_Results, New DataGridViewCellEventArgs(0, 2)})
        Assert.Equal(2, f.plfsim_iresult)
        Untick(1)
        Assert.Equal({True, False, True}, f.pla_arrGroups.Select(Function(x) x.bShow))
    End Sub

    ''' <summary>In pla mode, unticking a part hides its mesh or its bars, also when the next result is shown.</summary>
    <Fact>
    Public Sub UntickingHidesAPlaPart()
        Dim s As String = PF.WritePla(App.TempDir())
        Dim f As Form1 = App.Start()
        PF.German(Sub() f.plfall_Oeffnen(s, False))
        Untick(1)
        Untick(2)
        ' The entities are Mesh, Mesh, Bar, Bar, so unticking group 1 hides the second mesh and
        ' unticking group 2 hides both bars.
        Assert.Equal({True, False, False, False}, f.VP.Entities.Select(Function(e) e.Visible))
        f.plfsim_ResultClicked(1)
        ' Showing another result rebuilds the deformed meshes, and the hidden ones must stay
        ' hidden.
        Assert.Equal({True, False, False, False}, f.VP.Entities.Select(Function(e) e.Visible))
    End Sub

    <Fact>
    Public Sub ReorderAndInvertAreSavedAndReopened()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        f.MENU_plfsim_ChangeResultOrder.PerformClick()
        Dim m = Forms.Form_plfsim_MoveResults
        m.DG_Resultlist.CurrentCell = m.DG_Resultlist.Rows(2).Cells(0)
        ' Moving row 2 up swaps it with row 1, which the name order below confirms.
        m.CB_Up.PerformClick()
        m.CB_OK.PerformClick()
        Assert.Equal("Eigengewicht,120 Hz,50 Hz", Names(f))
        ' The isStatic flags travel with their results.
        Assert.Equal({True, False, False}, f.pla_arrResults.Select(Function(r) r.isStatic))
        ' The stress bytes moved with their result: block 1 is now 120 Hz's.
        Assert.Equal(PF.Stress(2, 4), f.pla_arrStressData(82 + 3))
        ' Invert 50 Hz (now result 2): vertex 2 (x = 200) moved +y, now -y.
        f.plfsim_iresult = 2
        ' Result 2's block starts at 2 * 3 * 82 = 492; vertex 2's y adds 3 * 2 + 1, giving index
        ' 499.
        Dim i As Integer = 2 * 3 * 82 + 3 * 2 + 1
        Dim d As Double = f.pla_arrResultData(i)
        f.MENU_plfsim_ErgebnisInvertieren.PerformClick()
        Assert.Equal(-d, f.pla_arrResultData(i), 3)
        ' Requiring a clearly positive start value makes the sign flip a real check rather than a
        ' comparison of two zeros.
        Assert.True(d > 0.6)
    End Sub

    <Fact>
    Public Sub SelfWeightCasesAreSavedAndPlayed()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        f.MENU_plfsim_SelfWeight.PerformClick()
        Dim w = Forms.Form_plfsim_SelfWeight
        w.DGSelfWeight.Rows(1).Cells(2).Value = 5
        ' Column 10 of row 0 is the value that CB_FirstPivotPointForAll copies to every row, as
        ' row 2 shows next.
        w.DGSelfWeight.Rows(0).Cells(10).Value = 1
        w.CB_FirstPivotPointForAll.PerformClick()
        Assert.Equal(1, w.DGSelfWeight.Rows(2).Cells(10).Value)
        w.CB_OK.PerformClick()
        ' Reopened from the file written with stress values.
        Assert.True(f.plfsim_isSelfWeight)
        Assert.Equal({0.0, 5.0, 0.0}, f.plfsim_SelfWeightLoadCase.Select(Function(c) c.DX))
        f.VP.ToolBar.Buttons(5).Pushed = True
        f.ButtonPressed_PlayPause(True)
        Dim dx As New List(Of Single)
        For k As Integer = 1 To 8
            ' Backdating the start time keeps each tick from waiting on the wall clock. Across the
            ' eight ticks the displacement must reach the full DX of 5.
            f.plfall_time1 = Date.Now.AddSeconds(-10)
            f.renlania_TimerTick()
            dx.Add(f.plfsim_SelfWeight_dX)
        Next
        Assert.Equal(5.0F, dx.Max())
        f.MENU_plfsim_SelfWeight.PerformClick()
        ' Deleting the self-weight cases, then saving and reopening, must leave the file without
        ' them.
        w.CB_DeleteFlag.PerformClick()
        f.TSMSide_Save.PerformClick()
        f.plfall_Oeffnen(f.plfall_sModelFile, False)
        Assert.False(f.plfsim_isSelfWeight)
    End Sub

    <Fact>
    Public Sub AddedLineIsSaved()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        f.MENU_plfsim_AddLines.PerformClick()
        ' Pick points follow Platte's vertices in triangle order 0, 1, 4, 3, 2, 5.
        For Each k As Integer In {0, 2}
            ' The vertex is chosen through SelectedVertexID instead of a screen pick. k = 0 and k
            ' = 2 are Platte's vertices 0 and 4, so the click adds edge 0-4.
            f.plfall_SelectedVertexID = f.plfsim_iAddLines_StartEntity + k
            PF.Raise(f, "VP_MouseClick", New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
        Next
        Apply()
        Assert.Contains("0-4", Edges(f, 0))
        ' Six original edges plus the one added.
        Assert.Equal(7, Edges(f, 0).Count)
    End Sub

    <Fact>
    Public Sub DeletedLineIsSaved()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        f.MENU_plfsim_DeleteLines.PerformClick()
        ' Line k of Platte is entity StartEntity + k; line 1 is 1-2. A pick on a flagged line unflags it.
        f.TSM_plfsim_DeleteLines_SelectByPick.PerformClick()
        Flag(f, f.plfsim_iDeleteLines_StartEntity + 2)
        Flag(f, f.plfsim_iDeleteLines_StartEntity + 2)
        Flag(f, f.plfsim_iDeleteLines_StartEntity + 1)
        Apply()
        Assert.Equal({"0-1", "0-3", "2-5", "3-4", "4-5"}, Edges(f, 0))
    End Sub

    <Fact>
    Public Sub DeletedElementIsSaved_SwitchedNormalIsSaved()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        f.MENU_plfsim_DeleteElements.PerformClick()
        Flag(f, f.plfsim_iDeleteElements_StartEntity + 2)
        Apply()
        ' Triangle 2's three index entries sit at 6..8 and read zero after deletion.
        Assert.Equal({0, 0, 0}, f.pla_arrTriangles.Skip(6).Take(3))
        f.MENU_plfsim_SwitchElementNormals.PerformClick()
        Flag(f, f.plfsim_iSwitchElements_StartEntity + 0)
        Apply()
        ' Triangle 0 was offsets 0, 3, 12 (vertices 0, 1, 4). Switching its normal reverses the
        ' winding to 0, 12, 3.
        Assert.Equal({0, 12, 3}, f.pla_arrTriangles.Take(3))
    End Sub

    <Fact>
    Public Sub MovedVertexIsSaved_AndASecondSessionOffersOnlyItsGroup()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        Dim mv = Forms.Form_plfsim_MoveVertices
        f.MENU_plfsim_MoveVertices.PerformClick()
        ' The first session is closed unchanged. The second must then offer only the visible
        ' group's nodes.
        mv.CB_OK.PerformClick()
        f.pla_arrGroups(0).bShow = False
        f.MENU_plfsim_MoveVertices.PerformClick()
        ' Wand's vertices 3, 4, 7, 6, nothing of the hidden Platte.
        Assert.Equal({9, 12, 21, 18}, f.plfsim_arrAddNodes)
        ' The third offered node is vertex 7, so only its z changes, from 100 to 110.
        f.VP.Entities(f.plfsim_iAddLines_StartEntity + 2).Selected = True
        mv.TB_dZ.Text = "10"
        mv.CB_Move.PerformClick()
        Assert.Equal({0.0F, 0, 0, 0, 0, 0, 100, 110}, Enumerable.Range(0, 8).Select(Function(v) f.pla_arrVertices(3 * v + 2)))
    End Sub

    <Fact>
    Public Sub MeasureDistanceOfTwoVertices()
        Dim f As Form1 = App.Open(PF.WritePlfsim(App.TempDir()))
        f.MENU_plfsim_MeasureDistance.PerformClick()
        ' The mouse is moved onto vertices 0 and 5 (top view) and clicked.
        For Each v As Integer In {0, 5}
            Dim p = f.VP.WorldToScreen(f.pla_arrVertices(3 * v), f.pla_arrVertices(3 * v + 1), f.pla_arrVertices(3 * v + 2))
            ' The projected y counts up from the bottom while mouse y counts down from the top,
            ' hence Height - p.Y.
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, CInt(p.X), CInt(f.VP.Height - p.Y), 0)
            ' Backdating the move start makes the hover count as settled before the click.
            f.plfall_MouseMoveStartzeit = Date.Now.AddSeconds(-1)
            PF.Raise(f, "VP_MouseMove", e)
            PF.Raise(f, "VP_MouseClick", e)
        Next
        ' Vertices 0 and 5 differ by 200 in x and 100 in y, so d = sqrt(50000), about 223.607.
        ' Format uses the current culture.
        Assert.StartsWith("d = " & Format(Math.Sqrt(200 ^ 2 + 100 ^ 2), "0.000") & " / dX = " & Format(200, "0.000") & " / dY = " & Format(100, "0.000"), f.StatusText)
        PF.Raise(f, "VP_KeyDown", New KeyEventArgs(Keys.Escape))
        Assert.Equal(Form1.eActionMode.None, f.plfsim_ActionMode)
        ' Leaving the mode removes the measuring helpers, back to the model's three entities.
        Assert.Equal(3, f.VP.Entities.Count)
    End Sub

    <Fact>
    Public Sub ImportResults_ImportGeometry_MoveVisibleParts()
        Dim d As String = App.TempDir()
        Dim f As Form1 = App.Open(PF.WritePlfsim(d))
        ' Import into a model with stress values from a file without them, then save and reopen.
        f.plfsim_Import_Results(PF.WritePlfsim(d, "ohne.plfsim", False))
        f.plfsim_SaveFile(f.plfall_sModelFile)
        f.plfall_Oeffnen(f.plfall_sModelFile, False)
        ' The imported results are appended after the existing three, and the save and reopen keep
        ' all six.
        Assert.Equal("Eigengewicht,50 Hz,120 Hz,Eigengewicht,50 Hz,120 Hz", Names(f))
        f.pla_arrGroups(1).bShow = False
        f.pla_arrGroups(2).bShow = False
        f.MENU_plfsim_SetStandardView.PerformClick()
        Forms.Form_plfsim_SavePosition.NumericUpDown_Z.Value = 7
        Forms.Form_plfsim_SavePosition.CB_ApplyMoveModel.PerformClick()
        ' Only Platte is visible, so vertices 0..5 move to z = 7. Vertices 3 and 4 belong to the
        ' hidden Wand too but move with Platte; Wand-only vertices 6 and 7 stay at 100.
        Assert.Equal({7.0F, 7, 7, 7, 7, 7, 100, 100}, Enumerable.Range(0, 8).Select(Function(v) f.pla_arrVertices(3 * v + 2)))
        ' Geometry from the unmoved file puts the nodes back.
        f.plfsim_Import_Geometry(Path.Combine(d, "ohne.plfsim"), True)
        f.plfsim_SaveFile(f.plfall_sModelFile)
        f.plfall_Oeffnen(f.plfall_sModelFile, False)
        ' Vertex 0's z is 0 again.
        Assert.Equal(0.0F, f.pla_arrVertices(2))
    End Sub

End Class
