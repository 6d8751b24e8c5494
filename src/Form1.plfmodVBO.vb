' Prepares a node-and-triangle model for display and fills its side panels. For each frequency it
' finds the largest nodal displacement length. plfmod_Normalenmittlung and plfmod_CreateVBO both
' fill plfmod_VBOData in the same component, polygon and triangle order, three slots per triangle,
' so the slot groups found by the first stay valid in the second; the first must therefore run
' before the second, on unchanged polygon data. plfmod_Zusammenfassung_Dreiecke gives
' neighbouring, nearly coplanar triangles a common polygon number, and plfmod_FillDatagrids lists
' components and results in two grid forms. All methods share the plfmod_ fields of Form1, chiefly
' the components, the polygons, the nodes and plfmod_Knoten_Mapping from node numbers to node
' indices.
Imports System.Runtime.CompilerServices
Imports devDept.CustomDrawables
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports Microsoft.VisualBasic.CompilerServices

Partial Public Class Form1
    Inherits Form

    '#########################################################
    '#############Deklarationen Begin ######################
    '#########################################################



    '#####################################################
    '#############Deklarationen Ende######################
    '#####################################################


    Public Sub plfmod_Vorausberechnung_MaximaleDeformation()

        Dim dVektorLength As Double
        Dim fUx As Double
        Dim fUy As Double
        Dim fUz As Double
        Dim iFrequ As Integer
        Dim iIndexIn_UFs_Ampl As Integer

        Dim i As Integer

        iFrequ = 0
        ' One maximum per frequency, reset to 0 before the scan; lengths are never negative, so a
        ' frequency stays 0 when there are no nodes or every displacement is zero.
        ReDim plfmod_MaximaleDeformationen(plfmod_Frequenz.Length - 1)
        For i = 0 To plfmod_MaximaleDeformationen.Length - 1
            plfmod_MaximaleDeformationen(i) = 0
        Next

        For i = 0 To plfmod_Knoten.Length - 1

            ' The node's Nummer is translated through plfmod_Knoten_Mapping into its row index in
            ' the amplitude array.
            iIndexIn_UFs_Ampl = plfmod_Knoten_Mapping(plfmod_Knoten(i).Nummer)

            For iFrequ = 0 To plfmod_Frequenz.Length - 1

                ' plfmod_UFs_Ampl holds, per mapped node, three consecutive blocks of
                ' plfmod_Frequenz.Length values for x, y and z. Example with 4 frequencies and
                ' mapped index 2: x at 24 + iFrequ, y at 28 + iFrequ, z at 32 + iFrequ.
                fUx = plfmod_UFs_Ampl(iIndexIn_UFs_Ampl * 3 * plfmod_Frequenz.Length + 0 * plfmod_Frequenz.Length + iFrequ)
                fUy = plfmod_UFs_Ampl(iIndexIn_UFs_Ampl * 3 * plfmod_Frequenz.Length + 1 * plfmod_Frequenz.Length + iFrequ)
                fUz = plfmod_UFs_Ampl(iIndexIn_UFs_Ampl * 3 * plfmod_Frequenz.Length + 2 * plfmod_Frequenz.Length + iFrequ)

                ' Euclidean length of the displacement; e.g. (3,4,0) gives 5, which replaces this
                ' frequency's maximum only if larger.
                dVektorLength = Math.Sqrt(fUx * fUx + fUy * fUy + fUz * fUz)

                If dVektorLength > plfmod_MaximaleDeformationen(iFrequ) Then
                    plfmod_MaximaleDeformationen(iFrequ) = dVektorLength
                End If


            Next


        Next

    End Sub

    ''' <summary>
    ''' Finds, per polygon, the sets of vertex buffer slots that share one position, so
    ''' plfmod_CreateVBO can later replace their flat face normals with one averaged normal.
    ''' </summary>
    Public Sub plfmod_Normalenmittlung()

        Dim iVBO_Begin As Integer = 0
        Dim pt1 As Integer, pt2 As Integer, pt3 As Integer, m1 As Integer, m2 As Integer, iDreieck As Integer

        For m1 = 0 To UBound(plfmod_Bauteile)

            If plfmod_Bauteile(m1).bHasPolygons Then

                ' Only components flagged with polygons take slots; each triangle takes three
                ' consecutive slots, counting from 0.
                For m2 = plfmod_Bauteile(m1).Entities_Polygone_Start To plfmod_Bauteile(m1).Entities_Polygone_Ende

                    ' VBOStart is the polygon's first slot; VBOEnd below ends as the first slot of
                    ' its last triangle, so the polygon covers VBOStart to VBOEnd + 2.
                    plfmod_Polygone(m2).VBOStart = iVBO_Begin

                    ' Vertices holds node numbers three per triangle; integer division drops a
                    ' trailing incomplete triple.
                    For iDreieck = 0 To plfmod_Polygone(m2).Vertices.Count \ 3 - 1

                        pt2 = plfmod_Knoten_Mapping(plfmod_Polygone(m2).Vertices(iDreieck * 3 + 0))
                        pt3 = plfmod_Knoten_Mapping(plfmod_Polygone(m2).Vertices(iDreieck * 3 + 1))
                        pt1 = plfmod_Knoten_Mapping(plfmod_Polygone(m2).Vertices(iDreieck * 3 + 2))

                        ' Only positions are written here, copied from plfmod_Knoten, so corners
                        ' of the same node compare exactly equal below; normals and texture
                        ' coordinates come later from plfmod_CreateVBO.
                        plfmod_VBOData(iVBO_Begin + 0).x = plfmod_Knoten(pt2).x
                        plfmod_VBOData(iVBO_Begin + 0).y = plfmod_Knoten(pt2).y
                        plfmod_VBOData(iVBO_Begin + 0).z = plfmod_Knoten(pt2).z
                        plfmod_VBOData(iVBO_Begin + 1).x = plfmod_Knoten(pt3).x
                        plfmod_VBOData(iVBO_Begin + 1).y = plfmod_Knoten(pt3).y
                        plfmod_VBOData(iVBO_Begin + 1).z = plfmod_Knoten(pt3).z
                        plfmod_VBOData(iVBO_Begin + 2).x = plfmod_Knoten(pt1).x
                        plfmod_VBOData(iVBO_Begin + 2).y = plfmod_Knoten(pt1).y
                        plfmod_VBOData(iVBO_Begin + 2).z = plfmod_Knoten(pt1).z

                        plfmod_Polygone(m2).VBOEnd = iVBO_Begin
                        iVBO_Begin = iVBO_Begin + 3
                    Next

                Next

            End If

        Next

        'Arrays initialisieren (Element i wird als neue Collection instanziiert)
        ReDim plfmod_Normalenmittelung(plfmod_Triangles.Length * 3 - 1)
        Dim index As Integer
        ' One empty list per slot, sized from plfmod_Triangles.Length * 3, so the slots filled
        ' above must fit in that range.
        For index = 0 To plfmod_Normalenmittelung.Length - 1

            Dim list As New List(Of Integer)
            list.Clear()
            plfmod_Normalenmittelung(index) = list

        Next

        '2DimArray für Normalenmittelung füllen
        For m1 = 0 To UBound(plfmod_Polygone)
            ' Compares every slot pair inside one polygon using exact floating-point equality, so
            ' slots of different nodes with identical coordinates are grouped as well.
            For pt1 = plfmod_Polygone(m1).VBOStart To plfmod_Polygone(m1).VBOEnd + 2
                For pt2 = plfmod_Polygone(m1).VBOStart To plfmod_Polygone(m1).VBOEnd + 2
                    If pt1 <> pt2 Then
                        If (plfmod_VBOData(pt1).x = plfmod_VBOData(pt2).x And
                            plfmod_VBOData(pt1).y = plfmod_VBOData(pt2).y And
                            plfmod_VBOData(pt1).z = plfmod_VBOData(pt2).z) Then
                            ' The higher slot always goes into the lower slot's list; both orders
                            ' of each pair are visited, so each pair is added twice, which the
                            ' later sort and DeleteDoublicates step handles.
                            If pt1 < pt2 Then
                                plfmod_Normalenmittelung(pt1).Add(pt2)
                            Else
                                plfmod_Normalenmittelung(pt2).Add(pt1)
                            End If
                        End If
                    End If
                Next
            Next
        Next

        'Löschen von Vertices, für die die Normalen gemittelt werden (ergeben quasi eine Entartung eines Polygons)
        For m1 = 0 To plfmod_Normalenmittelung.Length - 1
            ' Walking upward, a group's lowest slot is reached first and empties the lists of all
            ' higher members, so only the lowest keeps the group. Example: slots 3, 7, 12 at one
            ' position give list 3 = {7,12,7,12} and list 7 = {12,12}; visiting 3 clears lists 7
            ' and 12.
            Dim list As List(Of Integer) = plfmod_Normalenmittelung(m1)
            If list.Count > 0 Then
                For pt1 = 0 To list.Count - 1
                    plfmod_Normalenmittelung(list(pt1)).Clear()
                Next
            End If
        Next

        'Sortieren und Löschen der Doublicates
        For m1 = 0 To plfmod_Normalenmittelung.Length - 1
            Dim list As List(Of Integer) = plfmod_Normalenmittelung(m1)
            If list.Count > 0 Then
                list.Sort()
                list = DeleteDoublicates(list)
                plfmod_Normalenmittelung(m1) = list
            End If
        Next

        'Komprimieren
        iVBO_Begin = 0

        ' Counts non-empty lists to size the compact array; with no shared positions the count is
        ' 0 and both arrays end up empty.
        For m1 = 0 To plfmod_Normalenmittelung.Length - 1
            Dim list As List(Of Integer) = plfmod_Normalenmittelung(m1)
            If list.Count > 0 Then
                iVBO_Begin = iVBO_Begin + 1
            End If
        Next

        Dim Normalenmittelung2(iVBO_Begin - 1) As List(Of Integer)
        iVBO_Begin = 0
        For m1 = 0 To plfmod_Normalenmittelung.Length - 1

            Dim list As New List(Of Integer)
            list = plfmod_Normalenmittelung(m1)

            If list.Count > 0 Then

                ' The owner slot is added to its own list, so each final group names all members
                ' in ascending order, e.g. {3,7,12}, and has at least two slots.
                list.Add(m1)
                list.Sort()
                Normalenmittelung2(iVBO_Begin) = list
                iVBO_Begin = iVBO_Begin + 1

            End If

        Next

        ' From here plfmod_Normalenmittelung holds only the groups rather than one entry per slot,
        ' the form plfmod_CreateVBO reads.
        ReDim plfmod_Normalenmittelung(Normalenmittelung2.Length - 1)
        For m1 = 0 To Normalenmittelung2.Length - 1

            plfmod_Normalenmittelung(m1) = Normalenmittelung2(m1)

        Next

    End Sub

    ''' <summary>
    ''' Gives adjacent, nearly coplanar triangles of one component a common polygon number in
    ''' plfmod_Triangles. tempList(i) collects the polygon indices linked to polygon i and starts
    ''' with i itself.
    ''' </summary>
    Public Sub plfmod_Zusammenfassung_Dreiecke()

        Dim sPolygon_Aktuell As Integer
        Dim sPolygon_Vergleich As Integer
        Dim sVertex As New plfmod_Vertex
        Dim tempList(plfmod_Polygone.Length - 1) As List(Of Integer)

        'Liste initialisieren
        For i As Integer = 0 To tempList.Length - 1
            tempList(i) = New List(Of Integer)
            tempList(i).Clear()
            tempList(i).Add(i)
        Next

        For i As Integer = 0 To UBound(plfmod_Bauteile)
            If plfmod_Bauteile(i).bHasPolygons Then
                For ii As Integer = plfmod_Bauteile(i).Entities_Polygone_Start To plfmod_Bauteile(i).Entities_Polygone_Ende
                    ' Only polygons with exactly three vertices take part, as their corners define
                    ' the comparison plane.
                    If plfmod_Polygone(ii).Vertices.Count = 3 Then
                        '3 Knoten des aktuellen Polygons in globalen Koordinaten (3-Eckpunkte)
                        Dim Vertex_grob1 As Integer = plfmod_Knoten_Mapping(plfmod_Polygone(ii).Vertices(0))
                        Dim Vertex_grob2 As Integer = plfmod_Knoten_Mapping(plfmod_Polygone(ii).Vertices(1))
                        Dim Vertex_grob3 As Integer = plfmod_Knoten_Mapping(plfmod_Polygone(ii).Vertices(2))
                        Dim vertexPoint3D_1 As New Point3D(plfmod_Knoten(Vertex_grob1).x, plfmod_Knoten(Vertex_grob1).y, plfmod_Knoten(Vertex_grob1).z)
                        Dim vertexPoint3D_2 As New Point3D(plfmod_Knoten(Vertex_grob2).x, plfmod_Knoten(Vertex_grob2).y, plfmod_Knoten(Vertex_grob2).z)
                        Dim vertexPoint3D_3 As New Point3D(plfmod_Knoten(Vertex_grob3).x, plfmod_Knoten(Vertex_grob3).y, plfmod_Knoten(Vertex_grob3).z)
                        'Ebene des aktuellen Polygons
                        Dim Plane_01 As New Plane(vertexPoint3D_1, vertexPoint3D_2, vertexPoint3D_3)
                        ' Only later polygons of the same component are compared, so each link is
                        ' first recorded in the lower index's list.
                        For i02 As Integer = ii To plfmod_Bauteile(i).Entities_Polygone_Ende
                            If ii <> i02 Then
                                If plfmod_Polygone(i02).Vertices.Count = 3 Then
                                    '3 Knoten des Vergleichs-Polygons in globalen Koordinaten (3-Eckpunkte)
                                    Dim Vertex_grob1_b As Integer = plfmod_Knoten_Mapping(plfmod_Polygone(i02).Vertices(0))
                                    Dim Vertex_grob2_b As Integer = plfmod_Knoten_Mapping(plfmod_Polygone(i02).Vertices(1))
                                    Dim Vertex_grob3_b As Integer = plfmod_Knoten_Mapping(plfmod_Polygone(i02).Vertices(2))
                                    Dim vertexPoint3D_1_b As New Point3D(plfmod_Knoten(Vertex_grob1_b).x, plfmod_Knoten(Vertex_grob1_b).y, plfmod_Knoten(Vertex_grob1_b).z)
                                    Dim vertexPoint3D_2_b As New Point3D(plfmod_Knoten(Vertex_grob2_b).x, plfmod_Knoten(Vertex_grob2_b).y, plfmod_Knoten(Vertex_grob2_b).z)
                                    Dim vertexPoint3D_3_b As New Point3D(plfmod_Knoten(Vertex_grob3_b).x, plfmod_Knoten(Vertex_grob3_b).y, plfmod_Knoten(Vertex_grob3_b).z)
                                    'mind. ein Knoten muss identisch mit den Eckpunkten des aktuellen Polygons verglichen werden und alle 3 Knoten müssen in der Ebene liegen
                                    If Vertex_grob1_b = Vertex_grob1 Or Vertex_grob2_b = Vertex_grob1 Or Vertex_grob3_b = Vertex_grob1 Or
                                        Vertex_grob1_b = Vertex_grob2 Or Vertex_grob2_b = Vertex_grob2 Or Vertex_grob3_b = Vertex_grob2 Or
                                        Vertex_grob1_b = Vertex_grob3 Or Vertex_grob2_b = Vertex_grob3 Or Vertex_grob3_b = Vertex_grob3 Then
                                        ' Linked when the triangles share at least one mapped node
                                        ' and all three corners of the other triangle lie within
                                        ' 0.01 of this triangle's plane.
                                        If Math.Abs(vertexPoint3D_1_b.DistanceTo(Plane_01)) < 0.01 AndAlso Math.Abs(vertexPoint3D_2_b.DistanceTo(Plane_01)) < 0.01 AndAlso
                                           Math.Abs(vertexPoint3D_3_b.DistanceTo(Plane_01)) < 0.01 Then
                                            tempList(ii).Add(i02)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        For i As Integer = 0 To tempList.Length - 1
            Dim tList = DeleteDoublicates(tempList(i))
            tempList(i) = tList
        Next

        'Mergen
        ' => nur Verknüpften Polygone werden berücksichtigt
        For i As Integer = 0 To tempList.Length - 1
            ' Every member of list i receives all other members of list i, making links symmetric;
            ' since lists grow in place while i rises, groups found earlier can spread into later
            ' lists within this pass.
            Dim tList As List(Of Integer) = tempList(i)
            If tList.Count > 0 Then
                For ii As Integer = 0 To tList.Count - 1

                    '#########################################################################################
                    'Prv-Current (hier die weitere Zuordnung)
                    '#########################################################################################
                    For iii As Integer = 0 To tList.Count - 1
                        If ii <> iii Then
                            tempList(tList(ii)).Add(tList(iii))
                        End If
                    Next
                    tempList(tList(ii)) = DeleteDoublicates(tempList(tList(ii)))

                Next
            End If
        Next

        'Sortieren und Löschen der Doublicates
        For i As Integer = 0 To tempList.Length - 1
            Dim tList = DeleteDoublicates(tempList(i))
            tList.Sort()
            tempList(i) = tList
        Next

        'Löschen der Polygone mit mehr als 2 Einträgen, um dann beim Zusammenfügen,
        'nur noch eigenständige Polygone zu verarbeiten
        For i As Integer = 0 To tempList.Length - 1
            ' Lists with more than two entries keep their group and empty the lists of every entry
            ' after the first; lists with two or fewer entries are emptied, so two triangles
            ' linked only to each other get no new number. Example: list 4 = {4,7,9} clears lists
            ' 7 and 9.
            Dim tList As List(Of Integer) = tempList(i)
            If tList.Count > 2 Then
                For i02 As Integer = 1 To tList.Count - 1
                    tempList(tList(i02)).Clear()
                Next
            Else
                tempList(i).Clear()
            End If
        Next

        For i As Integer = 0 To tempList.Length - 1
            If tempList(i).Count > 1 Then
                Dim tList As New List(Of Integer)
                tList = tempList(i)
                ' iPolygon counts from 1 while polygon indices count from 0, hence the +1; the
                ' group takes its smallest index's number. Example: group {4,7,9} turns every
                ' triangle with iPolygon 5, 8 or 10 into 5.
                sPolygon_Aktuell = tList(0) + 1
                ' Every triangle is checked against every group member, so cost grows with
                ' triangle count times group size.
                For i02 As Integer = 0 To plfmod_Triangles.Length - 1
                    For i03 As Integer = 0 To tList.Count - 1
                        If plfmod_Triangles(i02).iPolygon = tList(i03) + 1 Then
                            plfmod_Triangles(i02).iPolygon = sPolygon_Aktuell
                        End If
                    Next
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Fills plfmod_VBOData with position, normal and texture coordinate for each triangle corner,
    ''' then smooths normals over the groups from plfmod_Normalenmittlung, which must have run on
    ''' the same polygon data.
    ''' </summary>
    Public Sub plfmod_CreateVBO()

        Dim iMinimalBrightness As Byte = 128
        Dim colR As Byte
        Dim ColG As Byte
        Dim colB As Byte
        Dim m1 As Integer, m2 As Integer, pt1 As Integer, pt2 As Integer, pt3 As Integer, iVerticesID As Integer, iDreieck As Integer

        Dim plfmod_VBODataTemp As New plfmod_Vertex

        'Arrays initialisieren (Element i wird als neue Collection instanziiert)
        iVerticesID = 0

        Dim fNormalenrichtung_x As Single
        Dim fNormalenrichtung_y As Single
        Dim fNormalenrichtung_z As Single
        Dim fTextureCoord As Single

        For m1 = 0 To UBound(plfmod_Bauteile)

            colR = plfmod_Bauteile(m1).colR
            ColG = plfmod_Bauteile(m1).ColG
            colB = plfmod_Bauteile(m1).colB
            ' Spreads components evenly over texture coordinates 0 to 1, e.g. 5 components give 0,
            ' 0.25, 0.5, 0.75, 1; a single component gets 0, which avoids dividing by zero.
            fTextureCoord = If(plfmod_Bauteile.Length > 1, m1 / (plfmod_Bauteile.Length - 1), 0)

            ' In plftda display mode the component colour is replaced by one grey value.
            If plfall_iDisplayMode = eDisplaymode.plftda Then
                colR = plftda_Graustufe
                ColG = plftda_Graustufe
                colB = plftda_Graustufe
            End If

            If plfmod_Bauteile(m1).bHasPolygons Then

                If (plfmod_Bauteile(m1).bShow) Then

                    For m2 = plfmod_Bauteile(m1).Entities_Polygone_Start To plfmod_Bauteile(m1).Entities_Polygone_Ende

                        ' Same traversal and corner order as plfmod_Normalenmittlung, which keeps
                        ' the grouped slot indices pointing at the same corners.
                        For iDreieck = 0 To plfmod_Polygone(m2).Vertices.Count \ 3 - 1

                            pt2 = plfmod_Knoten_Mapping(plfmod_Polygone(m2).Vertices(iDreieck * 3 + 0))
                            pt3 = plfmod_Knoten_Mapping(plfmod_Polygone(m2).Vertices(iDreieck * 3 + 1))
                            pt1 = plfmod_Knoten_Mapping(plfmod_Polygone(m2).Vertices(iDreieck * 3 + 2))

                            ' One flat face normal from corners 0, 1, 2 in that order, written to
                            ' all three slots before smoothing.
                            plfmod_Normalenberechnung(pt2, pt3, pt1, fNormalenrichtung_x, fNormalenrichtung_y, fNormalenrichtung_z)

                            ' Positions here come from plfmod_Knoten_Point3D, whereas the grouping
                            ' compared plfmod_Knoten coordinates.
                            plfmod_VBOData(iVerticesID + 0).x = plfmod_Knoten_Point3D(pt2).X
                            plfmod_VBOData(iVerticesID + 0).y = plfmod_Knoten_Point3D(pt2).Y
                            plfmod_VBOData(iVerticesID + 0).z = plfmod_Knoten_Point3D(pt2).Z
                            plfmod_VBOData(iVerticesID + 0).nx = fNormalenrichtung_x
                            plfmod_VBOData(iVerticesID + 0).ny = fNormalenrichtung_y
                            plfmod_VBOData(iVerticesID + 0).nz = fNormalenrichtung_z

                            plfmod_VBOData(iVerticesID + 1).x = plfmod_Knoten_Point3D(pt3).X
                            plfmod_VBOData(iVerticesID + 1).y = plfmod_Knoten_Point3D(pt3).Y
                            plfmod_VBOData(iVerticesID + 1).z = plfmod_Knoten_Point3D(pt3).Z
                            plfmod_VBOData(iVerticesID + 1).nx = fNormalenrichtung_x
                            plfmod_VBOData(iVerticesID + 1).ny = fNormalenrichtung_y
                            plfmod_VBOData(iVerticesID + 1).nz = fNormalenrichtung_z

                            plfmod_VBOData(iVerticesID + 2).x = plfmod_Knoten_Point3D(pt1).X
                            plfmod_VBOData(iVerticesID + 2).y = plfmod_Knoten_Point3D(pt1).Y
                            plfmod_VBOData(iVerticesID + 2).z = plfmod_Knoten_Point3D(pt1).Z
                            plfmod_VBOData(iVerticesID + 2).nx = fNormalenrichtung_x
                            plfmod_VBOData(iVerticesID + 2).ny = fNormalenrichtung_y
                            plfmod_VBOData(iVerticesID + 2).nz = fNormalenrichtung_z

                            ' In the _1_Colors mode each corner takes its node's texture
                            ' coordinate; otherwise all corners of the component share
                            ' fTextureCoord.
                            If plfmod_iTransparentFaces = eTransparentFaces._1_Colors Then
                                plfmod_VBOData(iVerticesID + 0).TextureCoord = plfmod_Knoten_Point3D_TextureCoord(pt2)
                                plfmod_VBOData(iVerticesID + 1).TextureCoord = plfmod_Knoten_Point3D_TextureCoord(pt3)
                                plfmod_VBOData(iVerticesID + 2).TextureCoord = plfmod_Knoten_Point3D_TextureCoord(pt1)
                            Else
                                plfmod_VBOData(iVerticesID + 0).TextureCoord = fTextureCoord
                                plfmod_VBOData(iVerticesID + 1).TextureCoord = fTextureCoord
                                plfmod_VBOData(iVerticesID + 2).TextureCoord = fTextureCoord
                            End If

                            iVerticesID = iVerticesID + 3

                        Next

                    Next

                Else

                    ' Hidden components still use up their slots, filled with a default
                    ' plfmod_Vertex, so later slot indices and the groups stay aligned.
                    For m2 = plfmod_Bauteile(m1).Entities_Polygone_Start To plfmod_Bauteile(m1).Entities_Polygone_Ende
                        For iDreieck = 0 To plfmod_Polygone(m2).Vertices.Count \ 3 - 1
                            plfmod_VBOData(iVerticesID + 0) = plfmod_VBODataTemp
                            plfmod_VBOData(iVerticesID + 1) = plfmod_VBODataTemp
                            plfmod_VBOData(iVerticesID + 2) = plfmod_VBODataTemp
                            iVerticesID = iVerticesID + 3
                        Next
                    Next

                End If

            End If

        Next

        Dim Nlist As List(Of Integer)
        Dim anzahl As Integer
        Dim mX As Double
        Dim mY As Double
        Dim mZ As Double
        Dim mD As Double
        Dim nX As Single
        Dim nY As Single
        Dim nZ As Single
        Dim i As Integer


        ' Each group's normals are averaged, renormalised and written back to every member, so
        ' corners sharing a position shade smoothly; this needs the flat normals set by the loop
        ' above.
        For i = 0 To plfmod_Normalenmittelung.Length - 1
            Nlist = plfmod_Normalenmittelung(i)
            If Nlist.Count > 0 Then
                anzahl = Nlist.Count
                mX = 0
                mY = 0
                mZ = 0
                For pt1 = 0 To Nlist.Count - 1
                    ' Dividing each term by anzahl gives the mean; e.g. (1,0,0) and (0,1,0)
                    ' average to (0.5,0.5,0), length about 0.7071, giving about (0.7071,0.7071,0).
                    mX = mX + plfmod_VBOData(Nlist(pt1)).nx / anzahl
                    mY = mY + plfmod_VBOData(Nlist(pt1)).ny / anzahl
                    mZ = mZ + plfmod_VBOData(Nlist(pt1)).nz / anzahl
                Next
                ' If the normals cancel out, mD is 0 and the Double division yields NaN
                ' components.
                mD = Math.Sqrt(mX * mX + mY * mY + mZ * mZ)
                nX = mX / mD
                nY = mY / mD
                nZ = mZ / mD
                For pt1 = 0 To Nlist.Count - 1
                    plfmod_VBOData(Nlist(pt1)).nx = nX
                    plfmod_VBOData(Nlist(pt1)).ny = nY
                    plfmod_VBOData(Nlist(pt1)).nz = nZ
                Next
            End If
        Next

    End Sub

    ''' <summary>
    ''' Unit normal as the cross product of (vertex2 - vertex1) and (vertex3 - vertex1), returned
    ''' through the three ByRef Singles. Example: (0,0,0), (1,0,0), (0,1,0) give (0,0,1), so
    ''' counter-clockwise corners face the viewer. Coincident or collinear corners make norm 0 and
    ''' the results NaN.
    ''' </summary>
    Public Sub plfmod_Normalenberechnung(vertex1 As Integer, vertex2 As Integer, vertex3 As Integer, ByRef n1 As Single, ByRef n2 As Single, ByRef n3 As Single)
        Dim vx, vy, vz, v1x, v1y, v1z, v2x, v2y, v2z As Double
        Dim norm As Double
        v1x = plfmod_Knoten_Point3D(vertex2).X - plfmod_Knoten_Point3D(vertex1).X
        v1y = plfmod_Knoten_Point3D(vertex2).Y - plfmod_Knoten_Point3D(vertex1).Y
        v1z = plfmod_Knoten_Point3D(vertex2).Z - plfmod_Knoten_Point3D(vertex1).Z
        v2x = plfmod_Knoten_Point3D(vertex3).X - plfmod_Knoten_Point3D(vertex1).X
        v2y = plfmod_Knoten_Point3D(vertex3).Y - plfmod_Knoten_Point3D(vertex1).Y
        v2z = plfmod_Knoten_Point3D(vertex3).Z - plfmod_Knoten_Point3D(vertex1).Z
        vx = v1y * v2z - v1z * v2y
        vy = v1z * v2x - v1x * v2z
        vz = v1x * v2y - v1y * v2x
        norm = Math.Sqrt(vx * vx + vy * vy + vz * vz)
        n1 = vx / norm
        n2 = vy / norm
        n3 = vz / norm
    End Sub

    ''' <summary>
    ''' Refills the group and result grids from plfmod_Bauteile and plfmod_Results and, in plfmod
    ''' display mode, opens their forms.
    ''' </summary>
    Public Sub plfmod_FillDatagrids()

        ' bDataGridsGetFilled marks the refill in progress; it is reset only inside the plfmod
        ' branch, so in other display modes it is still True on return.
        bDataGridsGetFilled = True

        My.Forms.Form_Groups.DG_Groups.Rows.Clear()
        My.Forms.Form_Results.DG_Results.Rows.Clear()

        Dim iCount As Integer
        If Not plfmod_Bauteile Is Nothing Then
            For iCount = 0 To UBound(plfmod_Bauteile)
                If plfall_iLanguage = eLanguage.Deutsch Then
                    ' Each group row holds the bShow checkbox value and the trimmed name in the
                    ' current language.
                    My.Forms.Form_Groups.DG_Groups.Rows.Add(plfmod_Bauteile(iCount).bShow, Trim(plfmod_Bauteile(iCount).Langname_Deutsch))
                Else
                    My.Forms.Form_Groups.DG_Groups.Rows.Add(plfmod_Bauteile(iCount).bShow, Trim(plfmod_Bauteile(iCount).Langname_Englisch))
                End If
            Next
        End If

        If plfall_iDisplayMode = eDisplaymode.plfmod Then
            If Not plfmod_Results Is Nothing Then
                For iCount = 0 To UBound(plfmod_Results)
                    ' Result names are trimmed and prefixed with one space.
                    My.Forms.Form_Results.DG_Results.Rows.Add(" " & Trim(plfmod_Results(iCount).Name))
                Next
            End If

            bDataGridsGetFilled = False

            ' The results form opens only when FRF data exists; Show(Me) makes each form owned by
            ' this form.
            If Not My.Forms.Form_Results.Visible AndAlso Not plfmod_bNoFRFData Then
                My.Forms.Form_Results.Show(Me)
                My.Forms.Form_Results.TopLevel = True
            End If

            If Not My.Forms.Form_Groups.Visible Then
                My.Forms.Form_Groups.Show(Me)
                My.Forms.Form_Groups.TopLevel = True
            End If
        End If

    End Sub

End Class
