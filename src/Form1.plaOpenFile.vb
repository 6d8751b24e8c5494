' Loads a text model file with VERTEX, GROUP and SOLUTION sections into the form's shared arrays,
' then refreshes the viewport, data grids and toolbars. pla_OpenFile reads the file four times:
' once to count entries and size arrays, then once each for vertex coordinates, group elements and
' per-solution displacements. It then packs the data into flat arrays and scales each solution's
' displacements. Groups are split into triangle ranges and a beam list, beam chains are put into
' walk order, and beam groups are moved after plain groups. The display calls at the end read
' these arrays, so they run only after every array is filled.
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics

Imports System.IO

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Imports System.Linq

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting

Imports System.Net.Mail
Imports System.Windows.Forms.DataVisualization

Imports System.Drawing
Imports System.Net.Sockets
Imports System.Management
Imports System.Text.RegularExpressions
Imports System.Resources


Imports System.Security.Cryptography

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "Main - Renlania"
    Public Sub pla_OpenFile(ByVal sFile As String, ByVal bAutoMode As Boolean)
        ' A missing file returns before anything is reset, so the model already on screen stays
        ' loaded.
        If IO.File.Exists(sFile) = False Then Exit Sub

        '###################################################################################
        'Wenn es die Kundenversion ist, wird der Dialog für die Farbumfärbung der Bauteile "ausgegraut"
        If bkundenversion = False Then
            Form_Results.DG_Results.Columns(0).ReadOnly = False
            Form_Groups.DG_Groups.Columns(1).ReadOnly = False
        Else
            Form_Results.DG_Results.Columns(0).ReadOnly = True
            Form_Groups.DG_Groups.Columns(1).ReadOnly = True
            Exit Sub
        End If
        VP.AccurateTransparency = False

        '###################################################################################
        Reset_All()
        plfall_iDisplayMode = eDisplaymode.pla
        plfall_Erzeugung_Toolbars(False)

        Dim sOpendFile As String = ""
        ' The original path is kept only for the window title that is set at the end.
        Dim sFilename_pla_org As String = sFile

        '###################################################################################
        'Prüfen ob er es um einen WANDERLASTPLA handelt
        Dim bWanderlast As Boolean = False
        ' The whole path is upper-cased and searched, so a folder name containing the word also
        ' sets the flag. The flag later switches deformation scaling from per-solution to global.
        If InStr(UCase(sFile), "WANDERLAST") > 0 Then
            bWanderlast = True
        End If

        '###################################################################################
        'Variablen und einlesen der PLA-daten
        Dim binpVERTEX As Boolean = False
        Dim binpGROUP As Boolean = False
        Dim binpSOLUTION As Boolean = False
        Dim reader As StreamReader
        Dim tmpstring As String
        Dim strArray() As String

        ' The file is opened four times. This first pass only counts entries so that every array
        ' can be sized before any data is stored.
        reader = New StreamReader(sFile)
        tmpstring = reader.ReadLine()

        ' The first line must be exactly "VERTEX" (case-sensitive), while the checks inside the
        ' loops use UCase. Any other first line returns before any array is built.
        If tmpstring <> "VERTEX" Then reader.Close() : Exit Sub

        tmpstring = reader.ReadLine()

        'Die Anzahl Vertices ermitteln
        binpVERTEX = True

        ' plavcount ends up as the highest vertex number, not the number of vertices, because
        ' pla_Vertices is indexed directly by vertex number.
        Dim plavcount As Integer = 0    'Max. Anzahl VERTEX
        Dim plagcount As Integer = 0    'Max. Anzahl GROUP
        Dim plasoltn As Integer = 0     'Max. Anzahl SOLUTION

        Dim platcount As Integer = 0    'Anzahl TRI + LIN
        Dim i As Integer


        '###################################################################################################
        'Daten einlesen 01
        '###################################################################################################
        'Einmalduchlauf um den Speicher für die Array's zu reservieren
        pla_Vertices = Nothing
        pla_Groups = Nothing

        Try
            While Not tmpstring Is Nothing

                If tmpstring <> "" Then
                    ' TRI and LIN lines are counted across all groups. The total sizes each
                    ' group's scratch arrays and the flat triangle list.
                    If Strings.Left(tmpstring, 3) = "TRI" Or Strings.Left(tmpstring, 3) = "LIN" Then
                        platcount = platcount + 1
                    End If

                    If tmpstring = "SOLUTION" Then
                        plasoltn = plasoltn + 1
                    End If

                    ' After a VERTEX header the next line is read at once, so the header word is
                    ' never parsed as a vertex number.
                    If UCase(tmpstring) = "VERTEX" Then
                        binpVERTEX = True : tmpstring = reader.ReadLine()
                    End If
                    ' A GROUP header ends vertex parsing. Later sections are not read as vertices
                    ' unless another VERTEX header appears.
                    If UCase(tmpstring) = "GROUP" Then
                        binpVERTEX = False
                        plagcount += 1
                    End If

                    If binpVERTEX Then
                        ' Periods become commas before the numbers are converted, and CInt and
                        ' CSng parse by the current culture. A non-numeric first token in the
                        ' vertex section throws here; Finally still closes the reader.
                        strArray = Split(Replace(tmpstring, ".", ","), " ")
                        If CInt(strArray(0)) > plavcount Then
                            plavcount = CInt(strArray(0))
                        End If
                    End If
                End If

                tmpstring = reader.ReadLine()
            End While
        Finally
            reader.Close()
        End Try

        ' With vertex numbers up to 250, pla_Vertices gets slots 0 to 250. With zero groups or
        ' zero solutions, the bound -1 gives an empty array.
        ReDim pla_Vertices(plavcount)
        ReDim pla_Groups(plagcount - 1)
        ReDim pla_sSolutions(plasoltn - 1)

        '###################################################################################################
        'Daten einlesen 02
        '###################################################################################################
        'Vertices einlesen
        For i = 0 To UBound(pla_Vertices)
            pla_Vertices(i).Nr = 0
            pla_Vertices(i).X = 0
            pla_Vertices(i).Y = 0
            pla_Vertices(i).Z = 0
            ' Each vertex gets one displacement and one stress slot per solution, indexed by the
            ' order of the SOLUTION headers.
            ReDim pla_Vertices(i).dX(plasoltn - 1)
            ReDim pla_Vertices(i).dY(plasoltn - 1)
            ReDim pla_Vertices(i).dZ(plasoltn - 1)
            ReDim pla_Vertices(i).Stress(plasoltn - 1)
        Next

        '###################################################################################
        'Vertices einlesen
        reader = New StreamReader(sFile)
        tmpstring = reader.ReadLine()

        If tmpstring <> "VERTEX" Then reader.Close() : Exit Sub

        tmpstring = reader.ReadLine()
        binpVERTEX = True

        Try
            While Not tmpstring Is Nothing

                If tmpstring <> "" Then
                    If UCase(tmpstring) = "VERTEX" Then
                        binpVERTEX = True : tmpstring = reader.ReadLine()
                    End If
                    If UCase(tmpstring) = "GROUP" Then
                        ' Reading stops at the first GROUP header. Only vertices before it get
                        ' coordinates, although a later VERTEX block still raises plavcount in the
                        ' first pass.
                        binpVERTEX = False : Exit While
                    End If

                    If binpVERTEX Then
                        strArray = Split(Replace(tmpstring, ".", ","), " ")
                        Dim ivnr As Integer = CInt(strArray(0))
                        ' Slots that are never written keep Nr = 0. Compaction later drops them,
                        ' so a vertex numbered 0 is dropped too.
                        pla_Vertices(ivnr).Nr = ivnr
                        pla_Vertices(ivnr).X = CSng(strArray(1))
                        pla_Vertices(ivnr).Y = CSng(strArray(2))
                        pla_Vertices(ivnr).Z = CSng(strArray(3))
                    End If
                End If

                tmpstring = reader.ReadLine()
            End While
        Finally
            reader.Close()
        End Try


        '###################################################################################################
        'Daten einlesen 03
        '###################################################################################################
        'Groups einlesen
        reader = New StreamReader(sFile)
        tmpstring = reader.ReadLine()
        Dim plaiTriangles As Integer = 0
        Dim plaiGroup As Integer = -1
        Dim plaGroup As New pla_Group
        Dim j As Integer

        ' The scratch arrays are sized to the total element count plus one, so any single group
        ' fits without growing.
        ReDim plaGroup.V1(platcount)
        ReDim plaGroup.V2(platcount)
        ReDim plaGroup.V3(platcount)

        For j = 0 To platcount
            plaGroup.V1(j) = 0
            plaGroup.V2(j) = 0
            plaGroup.V3(j) = 0
        Next
        i = 1
        ' The diameter list restarts with one 0.0 entry on every load.
        pla_arrBalkendurchmesser.Clear()
        pla_arrBalkendurchmesser.Add(0.0F)

        Try
            While Not tmpstring Is Nothing
                If tmpstring <> "" Then
                    ' A group header spans three lines: GROUP, the name, then "R G B". The line
                    ' read at the end of this block is the group's first element, and the
                    ' binpGROUP block below handles it in the same iteration.
                    If UCase(tmpstring) = "GROUP" Then
                        If plaiGroup = plagcount Then Exit While
                        If plaiGroup > -1 Then
                            ' When the next header arrives, the previous group is trimmed to an
                            ' upper bound equal to its element count. This leaves one trailing
                            ' zero slot. With 2 TRI lines the arrays run 0..2, and the copy loop
                            ' further down stops at UBound - 1.
                            ReDim Preserve plaGroup.V1(plaiTriangles)
                            ReDim Preserve plaGroup.V2(plaiTriangles)
                            ReDim Preserve plaGroup.V3(plaiTriangles)
                            pla_Groups(plaiGroup) = plaGroup
                        End If

                        plaiTriangles = 0
                        ReDim plaGroup.V1(platcount)
                        ReDim plaGroup.V2(platcount)
                        ReDim plaGroup.V3(platcount)
                        For j = 0 To platcount
                            plaGroup.V1(j) = 0
                            plaGroup.V2(j) = 0
                            plaGroup.V3(j) = 0
                        Next

                        binpGROUP = True
                        tmpstring = reader.ReadLine() : plaGroup.Name_Deutsch = tmpstring
                        tmpstring = reader.ReadLine() : strArray = Split(tmpstring, " ")
                        ' CByte throws for any colour value outside 0..255.
                        plaGroup.ColorR = CByte(strArray(0))
                        plaGroup.ColorG = CByte(strArray(1))
                        plaGroup.ColorB = CByte(strArray(2))
                        tmpstring = reader.ReadLine()
                        plaiGroup += 1
                    End If

                    If binpGROUP Then
                        strArray = Split(tmpstring, " ")
                        ' A line needs at least four tokens. Solution rows also pass this test
                        ' while binpGROUP stays True, but they are skipped because their first
                        ' token is neither TRI nor LIN.
                        If UBound(strArray) > 2 Then
                            If strArray(0) = "TRI" Then
                                plaGroup.V1(plaiTriangles) = CInt(strArray(1))
                                plaGroup.V2(plaiTriangles) = CInt(strArray(2))
                                plaGroup.V3(plaiTriangles) = CInt(strArray(3))
                                plaiTriangles = plaiTriangles + 1
                            End If
                            If strArray(0) = "LIN" Then
                                plaGroup.V1(plaiTriangles) = CInt(strArray(1))
                                plaGroup.V2(plaiTriangles) = CInt(strArray(2))
                                If UBound(strArray) > 2 Then
                                    ' For LIN, the fourth token is stored negated, and that
                                    ' negative V3 marks the element as a beam later on. CInt
                                    ' rounds, so "2.4" gives -2.
                                    plaGroup.V3(plaiTriangles) = -1 * CInt(Replace(strArray(3), ".", ","))
                                Else
                                    plaGroup.V3(plaiTriangles) = -10
                                End If
                                i = i + 1
                                plaiTriangles = plaiTriangles + 1
                            End If
                        End If
                    End If

                End If
                tmpstring = reader.ReadLine()
            End While
            ' The last group has no GROUP header after it, so it is trimmed and stored after the
            ' loop. With no GROUP at all, plaiGroup is still -1 and the store throws.
            ReDim Preserve plaGroup.V1(plaiTriangles)
            ReDim Preserve plaGroup.V2(plaiTriangles)
            ReDim Preserve plaGroup.V3(plaiTriangles)
            pla_Groups(plaiGroup) = plaGroup
        Finally
            reader.Close()
        End Try


        '###################################################################################################
        'Daten einlesen 04
        '###################################################################################################
        'Solutions einlesen
        reader = New StreamReader(sFile)
        ' The fourth pass fills the per-solution displacement and stress slots of each vertex.
        tmpstring = reader.ReadLine()
        binpSOLUTION = False
        ' plaiTriangles is reused here as the solution index. It starts at -1 so the first
        ' SOLUTION header makes it 0.
        plaiTriangles = -1
        plfsim_bhasStressValues = False

        Try
            While Not tmpstring Is Nothing
                If tmpstring <> "" Then
                    ' A solution header spans three lines: SOLUTION, a type line, then a name
                    ' line. The two are joined with a tab, for example "STATIC" & vbTab & name,
                    ' and split again when the results are built.
                    If tmpstring = "SOLUTION" Then
                        plaiTriangles = plaiTriangles + 1
                        binpSOLUTION = True
                        tmpstring = reader.ReadLine() : pla_sSolutions(plaiTriangles) = tmpstring
                        tmpstring = reader.ReadLine() : pla_sSolutions(plaiTriangles) = pla_sSolutions(plaiTriangles) & vbTab & tmpstring
                        tmpstring = reader.ReadLine()
                    End If

                    If binpSOLUTION Then
                        ' Data rows hold the vertex number, dX, dY, dZ and an optional stress
                        ' value. The vertex number indexes pla_Vertices directly, so a number
                        ' above the highest vertex number is out of range. Rows before the first
                        ' SOLUTION header are ignored.
                        strArray = Split(Replace(tmpstring, ".", ","), " ")
                        'Bilden eines temp-Arrays mit einer Iterations-Anzahl
                        pla_Vertices(CInt(strArray(0))).dX(plaiTriangles) = CSng(strArray(1))
                        pla_Vertices(CInt(strArray(0))).dY(plaiTriangles) = CSng(strArray(2))
                        pla_Vertices(CInt(strArray(0))).dZ(plaiTriangles) = CSng(strArray(3))
                        ' One row with a fifth token marks the whole file as having stress values.
                        ' Rows without one keep stress 0.
                        If strArray.Length >= 5 Then
                            pla_Vertices(CInt(strArray(0))).Stress(plaiTriangles) = CByte(strArray(4))
                            plfsim_bhasStressValues = True
                        End If
                    End If
                End If
                tmpstring = reader.ReadLine()
            End While
        Finally
            reader.Close()
        End Try

        '###################################################################################
        'Anzahl der Nr.0 ausrechnen
        Dim plavcountmax As Integer = 0
        ' Only slots with a positive Nr count as present vertices. This count sets the size of
        ' every flat array.
        For i = 0 To UBound(pla_Vertices)
            If pla_Vertices(i).Nr > 0 Then plavcountmax += 1
        Next
        pla_vcountmax = plavcountmax

        ' Coordinates are packed as x,y,z per present vertex. Result data holds one block of the
        ' same layout per solution, and stress holds one value per vertex per solution.
        ReDim pla_arrVertices(plavcountmax * 3 - 1)
        ReDim pla_arrCurrentRES(UBound(pla_arrVertices))
        ReDim pla_arrResultData(plasoltn * plavcountmax * 3 - 1) '0,1,2  0,1,2  ....
        ReDim pla_arrStressData(plasoltn * plavcountmax * 1 - 1) '0      0      ....

        '###################################################################################################
        'Daten einlesen 05
        '###################################################################################################
        'Array befüllen
        plavcountmax = 0
        ' Compaction walks the slots in number order. With 4 present vertices, compact vertex 1 in
        ' solution 2 writes dX to 2*4*3 + 1*3 = 27 and its stress to 2*4 + 1 = 9.
        For i = 0 To UBound(pla_Vertices)
            If pla_Vertices(i).Nr > 0 Then
                pla_arrVertices(plavcountmax * 3 + 0) = pla_Vertices(i).X
                pla_arrVertices(plavcountmax * 3 + 1) = pla_Vertices(i).Y
                pla_arrVertices(plavcountmax * 3 + 2) = pla_Vertices(i).Z

                'Die X + Y + Z-Koordinaten für die einzelnen Simulationsschritte
                Dim iSimSchritt As Integer
                For iSimSchritt = 0 To plasoltn - 1
                    pla_arrResultData(iSimSchritt * pla_vcountmax * 3 + plavcountmax * 3 + 0) = pla_Vertices(i).dX(iSimSchritt)
                    pla_arrResultData(iSimSchritt * pla_vcountmax * 3 + plavcountmax * 3 + 1) = pla_Vertices(i).dY(iSimSchritt)
                    pla_arrResultData(iSimSchritt * pla_vcountmax * 3 + plavcountmax * 3 + 2) = pla_Vertices(i).dZ(iSimSchritt)
                    pla_arrStressData(iSimSchritt * pla_vcountmax + plavcountmax) = pla_Vertices(i).Stress(iSimSchritt)
                Next

                ' NrNeu maps the file's vertex number to its compact index. The triangle and beam
                ' lists are built from it.
                pla_Vertices(i).NrNeu = plavcountmax
                plavcountmax += 1
            End If
        Next

        '###################################################################################################
        'Die Daten für die Deformationen berechnen
        '###################################################################################################
        Dim dist As Double = 0
        Dim maxDist As Double = 0
        ReDim pla_arrResults(plasoltn - 1)

        'Einmal "durchrechnen" um die Strings + max. Abstand zu ermitteln
        For iSimSchritt = 0 To plasoltn - 1
            ' The stored "type<tab>name" string is split again. Only the exact type "STATIC" marks
            ' a solution as static.
            strArray = Split(pla_sSolutions(iSimSchritt), vbTab)
            pla_arrResults(iSimSchritt).isStatic = False
            pla_arrResults(iSimSchritt).bHasStressValues = plfsim_bhasStressValues   'Prüfen ob Spannungsdaten vorhanden sind

            'Typ + Zeit
            If strArray(0) = "STATIC" Then pla_arrResults(iSimSchritt).isStatic = True
            pla_arrResults(iSimSchritt).Name = strArray(1)
            ' Each solution's range covers its own block. ResultEnde is the start of the last
            ' triple: with 4 vertices, solution 1 runs from 12 to 21.
            pla_arrResults(iSimSchritt).ResultStart = (iSimSchritt) * plavcountmax * 3
            pla_arrResults(iSimSchritt).ResultEnde = (iSimSchritt + 1) * plavcountmax * 3 - 3

            'Maximialen Abstand/Deformation ermitteln
            maxDist = 0
            For i = pla_arrResults(iSimSchritt).ResultStart To pla_arrResults(iSimSchritt).ResultEnde Step 3
                ' dist is the length of one vertex's displacement vector, and the largest length
                ' becomes the solution's MaxDeformation.
                dist = Math.Sqrt(pla_arrResultData(i + 0) * pla_arrResultData(i + 0) + _
                                  pla_arrResultData(i + 1) * pla_arrResultData(i + 1) + _
                                  pla_arrResultData(i + 2) * pla_arrResultData(i + 2))

                If dist > maxDist Then maxDist = dist
            Next
            ' An all-zero solution gets 1, so the division below leaves its zeros unchanged
            ' instead of dividing by zero.
            If maxDist <> 0 Then
                pla_arrResults(iSimSchritt).MaxDeformation = CSng(maxDist)
            Else
                pla_arrResults(iSimSchritt).MaxDeformation = 1
            End If

            pla_arrResults(iSimSchritt).bShallBeDeleted = False
        Next

        '###################################################################################################
        'Daten normieren (ganze Geschichte auf 1 runterskalieren)
        '###################################################################################################
        'Globales Maximum ermitteln
        Dim mxdistMax As Double = -10000000
        ' The global maximum across all solutions is only used for the WANDERLAST case.
        For iSimSchritt = 0 To plasoltn - 1
            If pla_arrResults(iSimSchritt).MaxDeformation > mxdistMax Then
                mxdistMax = pla_arrResults(iSimSchritt).MaxDeformation
            End If
        Next

        'Mit dem max. Abstand dividieren (effektiv immer kleiner 1)
        For iSimSchritt = 0 To plasoltn - 1
            Dim mxdist As Double
            ' With per-solution maxima of 2 and 4, the normal case scales both so each peaks at
            ' length 1. With WANDERLAST both are divided by 4, so the first peaks at 0.5 and the
            ' relative sizes between steps are kept.
            If bWanderlast = False Then
                mxdist = pla_arrResults(iSimSchritt).MaxDeformation
            Else
                mxdist = mxdistMax
            End If

            For i = pla_arrResults(iSimSchritt).ResultStart To pla_arrResults(iSimSchritt).ResultEnde Step 3
                pla_arrResultData(i + 0) = pla_arrResultData(i + 0) / mxdist
                pla_arrResultData(i + 1) = pla_arrResultData(i + 1) / mxdist
                pla_arrResultData(i + 2) = pla_arrResultData(i + 2) / mxdist
            Next
        Next

        '###################################################################################################
        'PLA-Gruppen in das Array befüllen
        '###################################################################################################
        Dim iTris As Integer
        Dim ipGroup As pla_Group
        ReDim pla_arrGroups(plagcount - 1)
        ' The triangle list holds three entries per element, and each entry is 3*NrNeu, an offset
        ' into pla_arrVertices rather than a vertex index.
        ReDim pla_arrTriangles(platcount * 3 - 1)
        iTris = 0
        For iGroup = 0 To UBound(pla_Groups)
            pla_arrGroups(iGroup).Name_Deutsch = pla_Groups(iGroup).Name_Deutsch
            pla_arrGroups(iGroup).Name_Englisch = pla_Groups(iGroup).Name_Englisch
            pla_arrGroups(iGroup).bShow = True
            pla_arrGroups(iGroup).ColorR = pla_Groups(iGroup).ColorR
            pla_arrGroups(iGroup).ColorG = pla_Groups(iGroup).ColorG
            pla_arrGroups(iGroup).ColorB = pla_Groups(iGroup).ColorB
            pla_arrGroups(iGroup).isBeams = False
            ' TriangleStart and TriangleEnde are the start offsets of a group's first and last
            ' triple in pla_arrTriangles.
            pla_arrGroups(iGroup).TriangleStart = iTris
            pla_arrGroups(iGroup).bTransparent = False


            '##############################################################################
            'Kopieren der Group-Daten
            ipGroup = pla_Groups(iGroup)

            ' The bound stops one short to skip the trailing zero slot left by the trim during
            ' group reading.
            For i = 0 To UBound(ipGroup.V1) - 1   '12.07.2013
                If ipGroup.V3(i) >= 0 Then
                    pla_arrTriangles(iTris + 0) = 3 * pla_Vertices(ipGroup.V1(i)).NrNeu
                    pla_arrTriangles(iTris + 1) = 3 * pla_Vertices(ipGroup.V2(i)).NrNeu
                    pla_arrTriangles(iTris + 2) = 3 * pla_Vertices(ipGroup.V3(i)).NrNeu
                    iTris = iTris + 3
                Else    '14.07.2013
                    ' A beam still occupies one triple, as a degenerate triangle with V2 repeated.
                    ' Its nodes, its negated diameter value and its group index are appended to
                    ' pla_arrBeams as four entries.
                    pla_arrTriangles(iTris + 0) = 3 * pla_Vertices(ipGroup.V1(i)).NrNeu
                    pla_arrTriangles(iTris + 1) = 3 * pla_Vertices(ipGroup.V2(i)).NrNeu
                    pla_arrTriangles(iTris + 2) = 3 * pla_Vertices(ipGroup.V2(i)).NrNeu
                    iTris = iTris + 3

                    pla_arrBeams.Add(pla_Vertices(ipGroup.V1(i)).NrNeu * 3)
                    pla_arrBeams.Add(pla_Vertices(ipGroup.V2(i)).NrNeu * 3)
                    pla_arrBeams.Add(ipGroup.V3(i))
                    pla_arrBeams.Add(iGroup)

                    pla_arrGroups(iGroup).isBeams = True
                End If   '14.07.2013
            Next
            '##############################################################################

            pla_arrGroups(iGroup).TriangleEnde = iTris - 3
        Next

        '##############################################################################
        'Daten für einen Mechanischen Balken "umsortieren"
        If pla_arrBeams.Count > 0 Then
            Dim iMechanicalBeam As Integer
            Dim iGroup As Integer
            Dim iKoord1, iKoord2 As Integer

            '##############################################################################
            'Neues Balkennetz definieren ==> Nachdem diese nicht sortiert sind
            Dim pla_arrBeams_koplett As List(Of Integer) = New List(Of Integer)

            '##############################################################################
            'Zwischenspeicher
            Dim arrKnoten1und2 As List(Of Integer)
            ' One neighbour list per compact vertex. The lists are cleared and rebuilt for every
            ' beam group.
            Dim arrBeams(pla_arrVertices.Length \ 3 - 1) As List(Of Integer)

            For i = 0 To arrBeams.Length - 1
                arrKnoten1und2 = New List(Of Integer)
                arrBeams(i) = arrKnoten1und2
            Next

            '##############################################################################
            'Einmal durchsuchen nach "MECHANICAL BEAMS"
            Dim arriGroupWithMechBeams As List(Of Integer) = New List(Of Integer)

            ' Groups with beams are collected once each, in the order they first appear in
            ' pla_arrBeams.
            For i = 0 To pla_arrBeams.Count - 1 Step 4
                If Not arriGroupWithMechBeams.Contains(pla_arrBeams(i + 3)) Then
                    arriGroupWithMechBeams.Add(pla_arrBeams(i + 3))
                End If
            Next

            '###################################################################
            If arriGroupWithMechBeams.Count > 0 Then
                For iMechanicalBeam = 0 To arriGroupWithMechBeams.Count - 1
                    '##############################################################################
                    'Alle Elemente in ein Array einlesen welches die Anschlussknoten anzeigt.
                    '##############################################################################
                    For j = 0 To arrBeams.Length - 1
                        arrBeams(j).Clear()
                    Next

                    '-#############################################################################
                    'Es wird zuerst die Info ausgelesen welche Knoten miteinander verbunden sind.
                    'Im folgenden Array hat die Info (von links nach rechts) das folgende Aussehen:
                    '
                    '     Knoten X
                    '          | Knoten Y
                    '          |             Durchmesser
                    '          |             |
                    '        Knoten         Knoten
                    '         Y im         X im
                    '        Array        Array
                    '         arrBeams     arrBeams
                    '-#############################################################################
                    Dim arrBeamsForSorting As List(Of struc_BalkenfuerSortierung) = New List(Of struc_BalkenfuerSortierung)

                    For j = 0 To pla_arrBeams.Count - 1 Step 4
                        If pla_arrBeams(j + 3) = arriGroupWithMechBeams(iMechanicalBeam) Then
                            Dim s_Sort As New struc_BalkenfuerSortierung
                            If pla_arrBeams(j + 0) < pla_arrBeams(j + 1) Then
                                s_Sort.iKnoten1 = pla_arrBeams(j + 0)
                                s_Sort.iKnoten2 = pla_arrBeams(j + 1)
                            Else
                                s_Sort.iKnoten1 = pla_arrBeams(j + 1)
                                s_Sort.iKnoten2 = pla_arrBeams(j + 0)
                            End If
                            s_Sort.iDurchmesser = pla_arrBeams(j + 2)
                            s_Sort.bUsed = False

                            arrBeamsForSorting.Add(s_Sort)
                        End If
                    Next

                    '-#############################################################################
                    'Alle Anschlussknoten ins Array übertragen!
                    '-#############################################################################
                    For j = 0 To arrBeamsForSorting.Count - 1
                        ' Node offsets divided by 3 give compact vertex indices. Each link is
                        ' added in both directions, and duplicates are skipped.
                        If Not arrBeams(arrBeamsForSorting(j).iKnoten1 \ 3).Contains(arrBeamsForSorting(j).iKnoten2 \ 3) Then
                            arrBeams(arrBeamsForSorting(j).iKnoten1 \ 3).Add(arrBeamsForSorting(j).iKnoten2 \ 3)
                        End If
                        If Not arrBeams(arrBeamsForSorting(j).iKnoten2 \ 3).Contains(arrBeamsForSorting(j).iKnoten1 \ 3) Then
                            arrBeams(arrBeamsForSorting(j).iKnoten2 \ 3).Add(arrBeamsForSorting(j).iKnoten1 \ 3)
                        End If
                    Next

                    '-#############################################################################
                    'Auswahl des Startpunktes der Berechnung
                    '-#############################################################################
                    Dim iEndpunkt As Integer
                    ' The walk starts at the lowest-indexed vertex with exactly one neighbour,
                    ' that is, the end of a chain. If no vertex qualifies, iGroup and iEndpunkt
                    ' keep the values they already had.
                    For i = 0 To arrBeams.Length - 1
                        If arrBeams(i).Count > 0 Then
                            If arrBeams(i).Count = 1 Then
                                iGroup = i
                                iEndpunkt = arrBeams(iGroup)(0)
                                Exit For
                            End If
                        End If
                    Next

                    '-#############################################################################
                    'Übertragung des geänderten Array's in's Balkennetz
                    '-#############################################################################
                    Dim bFound As Boolean = False
                    Dim l1val As Long
                    Dim arrBeamsCheck As New List(Of Long)
                    iKoord1 = iGroup
                    iKoord2 = iEndpunkt
                    If iKoord1 < iKoord2 Then
                        ' The two indices are packed smaller-first into one Long key, so an edge
                        ' matches in either direction. Nodes 5 and 12 give 5 + 100000000*12 =
                        ' 1200000005.
                        l1val = iKoord1 + 100000000 * CLng(iKoord2)
                    Else
                        l1val = iKoord2 + 100000000 * CLng(iKoord1)
                    End If
                    If Not arrBeamsCheck.Contains(l1val) Then
                        arrBeamsCheck.Add(l1val)
                        pla_arrBeams_koplett.Add(iGroup)
                        pla_arrBeams_koplett.Add(iEndpunkt)
                        ' The diameter is left as 0 here and copied from the original entries
                        ' after all walks are done.
                        pla_arrBeams_koplett.Add(0)
                        pla_arrBeams_koplett.Add(arriGroupWithMechBeams(iMechanicalBeam))
                    End If
                    iGroup = iEndpunkt
                    iEndpunkt = -1

                    ' At each node the first neighbour whose edge is not yet recorded is taken,
                    ' and the walk moves there. It ends when the current node has no unrecorded
                    ' edge, so branches off the path are not emitted.
                    Do Until bFound = True
                        If arrBeams(iGroup).Count > 0 Then
                            bFound = True
                            '-#############################################################################
                            'Der Weg muss mehr wie einen Punkt haben (am Start 1, in den Folgepässen mind. 2)
                            '-#############################################################################
                            For i = 0 To arrBeams(iGroup).Count - 1
                                iKoord1 = iGroup
                                iKoord2 = arrBeams(iGroup)(i)
                                iEndpunkt = iKoord2
                                If iKoord1 < iKoord2 Then
                                    l1val = iKoord1 + 100000000 * CLng(iKoord2)
                                Else
                                    l1val = iKoord2 + 100000000 * CLng(iKoord1)
                                End If
                                '###########################################################################
                                'Wenn dieser Punkt bereits im Array vorhanden ist weitermachen
                                '###########################################################################
                                If Not arrBeamsCheck.Contains(l1val) Then
                                    arrBeamsCheck.Add(l1val)
                                    pla_arrBeams_koplett.Add(iGroup)
                                    pla_arrBeams_koplett.Add(iEndpunkt)
                                    pla_arrBeams_koplett.Add(0)
                                    pla_arrBeams_koplett.Add(arriGroupWithMechBeams(iMechanicalBeam))
                                    bFound = False
                                    iGroup = iEndpunkt
                                    iEndpunkt = -1
                                    Exit For
                                End If
                            Next
                        Else
                            bFound = True
                        End If
                    Loop
                Next
            End If

            '-#############################################################################
            'Zuordnung der Durchmesser zu den Verbindungen umkehren
            If pla_arrBeams.Count = pla_arrBeams_koplett.Count Then
                For i = 0 To pla_arrBeams_koplett.Count - 1 Step 4
                    ' The walk list holds compact indices, so they are multiplied by 3 to compare
                    ' with the offsets in pla_arrBeams. Diameters are matched in either direction.
                    iKoord1 = 3 * pla_arrBeams_koplett(i + 0)
                    iKoord2 = 3 * pla_arrBeams_koplett(i + 1)
                    For j = 0 To pla_arrBeams.Count - 1 Step 4
                        If iKoord1 = pla_arrBeams(j + 0) And iKoord2 = pla_arrBeams(j + 1) Or _
                           iKoord1 = pla_arrBeams(j + 1) And iKoord2 = pla_arrBeams(j + 0) Then
                            pla_arrBeams_koplett(i + 2) = pla_arrBeams(j + 2)
                        End If
                    Next
                Next

                For i = 0 To pla_arrBeams.Count - 1 Step 4
                    ' pla_arrBeams is overwritten in place with the walk order, converted back to
                    ' offsets.
                    pla_arrBeams(i + 0) = 3 * pla_arrBeams_koplett(i + 0)
                    pla_arrBeams(i + 1) = 3 * pla_arrBeams_koplett(i + 1)
                    pla_arrBeams(i + 2) = pla_arrBeams_koplett(i + 2)
                    pla_arrBeams(i + 3) = pla_arrBeams_koplett(i + 3)
                Next
            End If
        End If

        '###################################################################################################
        'Die Reihenfolge der Gruppen neu anordnen! ==> 1. nicht transparent, 2. transparent
        '###################################################################################################

        Dim arrBeamsGroup As New List(Of Integer)
        Dim arrGroupsNew_inclTransparentGroups(UBound(pla_arrGroups)) As pla_arrGroup
        i = 0

        '###################################################################################################
        'Schritt1: Alle Gruppen welche NICHT Transparent sind
        '###################################################################################################
        For j = 0 To UBound(pla_arrGroups)
            ' The split is by isBeams, not by bTransparent, which is False for every group here.
            ' Plain groups come first in their original order, then beam groups. Triangle ranges
            ' move with their groups, so pla_arrTriangles itself is not reordered.
            If pla_arrGroups(j).isBeams = False Then
                arrGroupsNew_inclTransparentGroups(i) = pla_arrGroups(j)
                i = i + 1
            End If
        Next

        '###################################################################################################
        'Schritt2: Alle Beams (mech) werden NICHT Transparent sind
        '###################################################################################################
        For j = 0 To UBound(pla_arrGroups)
            If pla_arrGroups(j).isBeams = True Then
                arrGroupsNew_inclTransparentGroups(i) = pla_arrGroups(j)
                ' arrBeamsGroup stores pairs of old index and new index, one pair per beam group.
                arrBeamsGroup.Add(j) : arrBeamsGroup.Add(i)
                i = i + 1
            End If
        Next

        '###################################################################################################
        'Anpassen des Sortierung
        pla_arrGroups = arrGroupsNew_inclTransparentGroups

        '###################################################################################################
        'Anpassung des Balkennetzes bei den mechanischen Balken
        If arrBeamsGroup.Count >= 2 Then
            Dim i1, i2, iMyGroup As Integer
            Dim arrBeamsNew As List(Of Integer) = New List(Of Integer)

            '-#############################################################################
            'Nur wenn es mindestens 1 Verbindung gibt
            If pla_arrBeams.Count >= 4 Then
                ' Each beam entry's group index is remapped to the group's new position. With
                ' group 0 as beams and groups 1 and 2 plain, the new order is 1, 2, 0, so the pair
                ' (0, 2) turns group 0 into 2.
                For i1 = 0 To pla_arrBeams.Count - 1 Step 4
                    arrBeamsNew.Add(pla_arrBeams(i1 + 0))
                    arrBeamsNew.Add(pla_arrBeams(i1 + 1))
                    arrBeamsNew.Add(pla_arrBeams(i1 + 2))
                    iMyGroup = pla_arrBeams(i1 + 3)

                    For i2 = 0 To arrBeamsGroup.Count - 2 Step 2
                        If pla_arrBeams(i1 + 3) = arrBeamsGroup(i2 + 0) Then iMyGroup = arrBeamsGroup(i2 + 1)
                    Next
                    arrBeamsNew.Add(iMyGroup)
                Next
            End If

            '-#############################################################################
            'Ersetzen des Balken-Arrays
            pla_arrBeams.Clear()
            For i1 = 0 To arrBeamsNew.Count - 1
                pla_arrBeams.Add(arrBeamsNew(i1))
            Next
        End If

        '###################################################################################################
        'Anzeige aktualisieren
        '###################################################################################################
        plfall_iDisplayMode = eDisplaymode.pla
        ' The display mode and toolbars are set again now that all arrays are filled, followed by
        ' the name translation.
        plfall_Erzeugung_Toolbars(False)
        pla_Uebersetzung_Deutsch_Englisch()

        '###################################################################################################
        'Anzeige aktualisieren
        '###################################################################################################
        plfsim_Fill_DataGrids()
        ' The first result row is selected to match the solution index 0 shown just below.
        Form_Results.DG_Results.ClearSelection() : Form_Results.DG_Results.Rows(0).Selected = True
        Form_Groups.DG_Groups.ClearSelection()
        VP.Rendered.ShowEdges = True
        VP.Rendered.EdgeThickness = 1

        plfsim_Mesh_Show_Result(0, 1, False, True)                      'Die 1. Stufe anzeigen bei Groups und Dgv-Result
        plfsim_Mesh_Show_Result(0, 1, False, False)

        ' The beam conversion runs after the first solution is shown, so it works on the arrays as
        ' rebuilt above.
        plfpla_Beams_to_Triangles()
        'Hier werden die Beams in Circles umgewandelt und die Triangles als Beams angezeigt
        Me.Text = synoBex & " - " & sFilename_pla_org                 'Form-Text aktualisieren

        If bkundenversion = False Then
            ' Only non-customer builds make the save, settings and import items visible. They are
            ' never hidden here.
            TSMSide_Save.Visible = True                             'Save-Button nur für die interne Version sichtbar
            TSMSide_SaveAs.Visible = True
            TSMSide_Settings.Visible = True
            TSM_ImportPLA.Visible = True
        End If

        plfall_Activate_UserButtons(True, True, True, True, True, True, True)
        Set_Standard_View(False)

        ' The results window is shown only if it is hidden and plfsim_isSelfWeight is False. The
        ' groups window is shown whenever it is hidden.
        If Form_Results.Visible = False AndAlso plfsim_isSelfWeight = False Then
            Form_Results.Show(Me)
            Form_Results.TopLevel = True
        End If

        If Form_Groups.Visible = False Then
            Form_Groups.Show(Me)
            Form_Groups.TopLevel = True
        End If

        ' Auto mode calls the Save As handler directly, with Nothing for sender and arguments,
        ' after the model is fully loaded.
        If bAutoMode = True Then TSMSide_SaveAs_Click(Nothing, Nothing)

    End Sub

#End Region


End Class
