' Handles the simulation menu's selection commands and saves the plftda binary file. The two
' selection handlers act only in the current action mode (delete lines, delete elements or switch
' element normals). Each scans viewport entities from that mode's start index: one takes selected
' entities out of the mode's pending ID list and resets their color, the other hides them and
' makes them unselectable. A toggle flips the FE mesh display flag. Write_plftda first copies long
' names from the groups grid into the component array, then streams header, view, geometry and
' measurement data in a fixed order that reading code must mirror.
Imports System.IO

Partial Public Class Form1

#Region "Funktionen 'MenüReiter: Simulation'"



    ''' <summary>
    ''' Entity indices double as IDs, so an entity is taken out of the pending list only when it is
    ''' both selected and listed. Each block runs only if its list holds at least two IDs and at
    ''' least two entities lie from the start index onward. For example, start 5 with 6 entities
    ''' gives 5 &gt; 5, so the block is skipped; with 7 entities, indices 5 and 6 are checked.
    ''' </summary>
    Private Sub TSM_plfsim_DeleteLines_DeleteFlagsfromSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSM_plfsim_DeleteLines_DeleteFlagsfromSelection.Click
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        'Linien
        If plfsim_ActionMode = eActionMode.DeleteLines AndAlso plfsim_arrDeleteLines_IDs.Count > 1 AndAlso VP.Entities.Count - 1 > plfsim_iDeleteLines_StartEntity Then
            For i = plfsim_iDeleteLines_StartEntity To VP.Entities.Count - 1
                If VP.Entities(i).Selected = True AndAlso plfsim_arrDeleteLines_IDs.Contains(i) Then
                    plfsim_arrDeleteLines_IDs.Remove(i)
                    ' Lines go back to black, while elements and normals below go back to dim
                    ' gray.
                    VP.Entities(i).Color = Color.Black
                End If
            Next
            ' Clearing the selection keeps the entities just processed from being acted on again
            ' by the next menu command, and Invalidate redraws them in their new colors.
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If

        'Elemente
        If plfsim_ActionMode = eActionMode.DeleteElements AndAlso plfsim_arrDeleteElements_IDs.Count > 1 AndAlso VP.Entities.Count - 1 > plfsim_iDeleteElements_StartEntity Then
            For j = plfsim_iDeleteElements_StartEntity To VP.Entities.Count - 1
                If VP.Entities(j).Selected = True AndAlso plfsim_arrDeleteElements_IDs.Contains(j) Then
                    plfsim_arrDeleteElements_IDs.Remove(j)
                    VP.Entities(j).Color = Color.DimGray
                End If
            Next
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If

        'Elementnormalen
        If plfsim_ActionMode = eActionMode.SwitchElementNormals AndAlso plfsim_arrSwitchElements_IDs.Count > 1 AndAlso VP.Entities.Count - 1 > plfsim_iSwitchElements_StartEntity Then
            ' Switch-element normals use the same rule as elements, with their own list and start
            ' index.
            For k = plfsim_iSwitchElements_StartEntity To VP.Entities.Count - 1
                If VP.Entities(k).Selected = True AndAlso plfsim_arrSwitchElements_IDs.Contains(k) Then
                    plfsim_arrSwitchElements_IDs.Remove(k)
                    VP.Entities(k).Color = Color.DimGray
                End If
            Next
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the handler above, this one leaves the ID lists untouched and only hides selected
    ''' entities. Making them unselectable keeps them out of later selections, so later commands
    ''' skip them.
    ''' </summary>
    Private Sub TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSM_plfsim_DeleteLines_RemoveSelectedfromDisplay.Click
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        'Linien
        If plfsim_ActionMode = eActionMode.DeleteLines Then
            If VP.Entities.Count - 1 > plfsim_iDeleteLines_StartEntity Then
                For i = plfsim_iDeleteLines_StartEntity To VP.Entities.Count - 1
                    If VP.Entities(i).Selected = True Then
                        VP.Entities(i).Visible = False
                        VP.Entities(i).Selectable = False
                    End If
                Next
            End If

            ' The selection is cleared and the view redrawn whenever the mode matches, even when
            ' the range check skipped the loop.
            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If


        'Elemente
        If plfsim_ActionMode = eActionMode.DeleteElements Then
            If VP.Entities.Count - 1 > plfsim_iDeleteElements_StartEntity Then
                For j = plfsim_iDeleteElements_StartEntity To VP.Entities.Count - 1
                    If VP.Entities(j).Selected = True Then
                        VP.Entities(j).Visible = False
                        VP.Entities(j).Selectable = False
                    End If
                Next
            End If

            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If


        'Elementnormalen
        If plfsim_ActionMode = eActionMode.SwitchElementNormals Then
            If VP.Entities.Count - 1 > plfsim_iSwitchElements_StartEntity Then
                For k = plfsim_iSwitchElements_StartEntity To VP.Entities.Count - 1
                    If VP.Entities(k).Selected = True Then
                        VP.Entities(k).Visible = False
                        VP.Entities(k).Selectable = False
                    End If
                Next
            End If

            VP.Entities.ClearSelection()
            VP.Invalidate()
        End If
    End Sub


    Private Sub TSM_plfsim_FEMesh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSM_plfsim_FEMesh.Click
        ' Clicks made while plfall_CMSisLoading is set are ignored, so the flag stays as loading
        ' left it.
        If plfall_CMSisLoading = True Then Exit Sub

        ' The flag and the menu check state always change together; Invalidate makes the viewport
        ' redraw with the new mesh setting.
        If plfsim_FEMesh = True Then
            plfsim_FEMesh = False
            TSM_plfsim_FEMeshChecked = False
            VP.Invalidate()
        Else
            plfsim_FEMesh = True
            TSM_plfsim_FEMeshChecked = True
            VP.Invalidate()
        End If
    End Sub

#End Region

#Region "Funktionen 'Menüreiter: Datei'"


    ''' <summary>
    ''' Writes every section in one pass; BinaryWriter adds no field markers, so a reader must use
    ''' the same order and types.
    ''' </summary>
    Public Sub Write_plftda(ByVal sFile As String)

        Dim encoding As System.Text.Encoding
        Dim i As Integer

        'Langname auslesen
        If plfall_iLanguage = eLanguage.Englisch Then
            For i = 0 To plfmod_Bauteile.Length - 1
                plfmod_Bauteile(i).Langname_Englisch = CStr(Form_Groups.DG_Groups.Rows(i).Cells(1).Value)
            Next
        End If

        If plfall_iLanguage = eLanguage.Deutsch Then
            For i = 0 To plfmod_Bauteile.Length - 1
                plfmod_Bauteile(i).Langname_Deutsch = CStr(Form_Groups.DG_Groups.Rows(i).Cells(1).Value)
            Next
        End If

        'Falls der Name leer ist, nichts machen (Verhindert ungewollten Fehler)
        If sFile = "" Then Exit Sub

        'Write: Mit Kodierung, damit Umlaute gespeichert werden:
        encoding = System.Text.Encoding.UTF7

        'Alle Daten in Array schreiben
        Using bw As New System.IO.BinaryWriter(System.IO.File.Open(sFile, IO.FileMode.Create), encoding)
            With bw
                ' Fixed identification string at the start of the file.
                .Write("renlania GmbH plftda V2013.4.1.0.0.0")
                .Write(plfmod_Maschinenhersteller)
                .Write(plfmod_Maschinentyp)
                .Write(plfmod_Maschinennummer)
                .Write(plfmod_Messdatum)

                ' These placeholders keep the layout stable: one Boolean byte followed by three
                ' 4-byte Integer zeros.
                .Write(False) 'schon mal als "nGruppen" vorgesehen aber nie verwendet
                .Write(0) 'schon mal als "iBoundaryTypeX" vorgesehen aber nie verwendet
                .Write(0) 'schon mal als "iBoundaryTypeY" vorgesehen aber nie verwendet
                .Write(0) 'schon mal als "iBoundaryTypeZ" vorgesehen aber nie verwendet

                'Skalierungsfaktor
                .Write(CDbl(plfmod_sngAmplification))

                'Standardansichtsparameter (nur für GL)
                .Write(CByte(plfall_OrientationMode)) 'OrientationMode
                .Write(CDbl(plfall_StandardView_CameraRotationX)) 'StandardView_CameraRotationX 
                .Write(CDbl(plfall_StandardView_CameraRotationY)) 'StandardView_CameraRotationY 
                .Write(CDbl(plfall_StandardView_CameraRotationZ)) 'StandardView_CameraRotationZ 
                .Write(CDbl(plfall_StandardView_CameraRotationW)) 'StandardView_CameraRotationW 
                .Write(CDbl(plfall_StandardView_CameraTargetX)) 'StandardView_CameraTargetX 
                .Write(CDbl(plfall_StandardView_CameraTargetY)) 'StandardView_CameraTargetY 
                .Write(CDbl(plfall_StandardView_CameraTargetZ)) 'StandardView_CameraTargetZ 
                .Write(CDbl(plfall_StandardView_CameraDistance)) 'StandardView_CameraDistance 
                ' The two zoom values are written in their declared types, so their byte width
                ' follows those types.
                .Write(plfall_StandardView_ZoomOut_Perspective) 'StandardView_ZoomOut_Perspective
                .Write(plfall_StandardView_ZoomOut_Ortho) 'StandardView_ZoomOut_Ortho

                'Upper limit arrays: Jeweils Feldgröße - 1
                .Write(UBound(plfmod_Bauteile)) 'Upper limit array Bauteile
                ' UBound is written as length minus one, so a reader can size each array as bound
                ' + 1; an empty array yields -1.
                .Write(UBound(plfmod_Knoten)) 'Upper limit array Knoten
                .Write(UBound(plfmod_Knoten_Mapping)) 'Upper limit array Knoten_Mapping
                .Write(UBound(plfmod_Linien)) 'Upper limit array Linien
                .Write(UBound(plfmod_Triangles_Backup)) 'Upper limit array Triangles

                'Bauteildaten
                For i = 0 To UBound(plfmod_Bauteile)
                    .Write(plfmod_Bauteile(i).Kurzname)
                    .Write(plfmod_Bauteile(i).Langname_Deutsch)
                    .Write(plfmod_Bauteile(i).Langname_Englisch)
                    .Write(plfmod_Bauteile(i).colR)
                    .Write(plfmod_Bauteile(i).ColG)
                    .Write(plfmod_Bauteile(i).colB)
                    .Write(plfmod_Bauteile(i).bShow)
                Next

                'Knotendaten: 10mm Auflösung ist ausreichend, daher keine Nachkommastellen
                'ACHTUNG: Wird auch in TDALayout beim "BinaryWrite_Forander" verwendet
                For i = 0 To UBound(plfmod_Knoten)
                    .Write(plfmod_Knoten(i).Nummer)
                    .Write(plfmod_Knoten(i).Bauteil)
                    ' Each coordinate is divided by 10 as a Single, so x = 1234 is stored as
                    ' 123.4.
                    .Write(CSng(plfmod_Knoten(i).x) / 10)
                    .Write(CSng(plfmod_Knoten(i).y) / 10)
                    .Write(CSng(plfmod_Knoten(i).z) / 10)
                Next

                'Verzeichnis für Verbindung {Iarrays} mit Einträgen im Knotenarray
                For i = 0 To UBound(plfmod_Knoten_Mapping)
                    ' Mapping entries are written raw, one per index, with no conversion.
                    .Write(plfmod_Knoten_Mapping(i))
                Next

                'Liniendaten
                For i = 0 To UBound(plfmod_Linien)
                    ' A line stores its component and its start and end node values.
                    .Write(plfmod_Linien(i).Bauteil)
                    .Write(plfmod_Linien(i).Startknoten)
                    .Write(plfmod_Linien(i).Endknoten)
                Next

                'Dreieckslisten
                For i = 0 To UBound(plfmod_Triangles_Backup)
                    ' Triangles are taken from the backup array, so any edits elsewhere to the
                    ' live triangle list are not saved.
                    .Write(plfmod_Triangles_Backup(i).Bauteil)
                    .Write(plfmod_Triangles_Backup(i).V1)
                    .Write(plfmod_Triangles_Backup(i).V2)
                    .Write(plfmod_Triangles_Backup(i).V3)
                    .Write(plfmod_Triangles_Backup(i).iPolygon)
                Next

                'Messdaten
                .Write(plftda_Result.iAnzahl_Zeitschritte)
                .Write(plftda_Result.iAnzahl_Messpunkte)
                ' This loop is bounded by the stored point count rather than the array length, so
                ' the count written above matches the number of entries.
                For i = 0 To plftda_Result.iAnzahl_Messpunkte - 1
                    .Write(plftda_Result.arrMesspunkte(i))
                Next
                .Write(plftda_Result.iMesspunktPlot)
                'Result.dSkalierung: Wird in TDA nicht verwendet
                For i = 0 To plftda_Result.dSkalierung.Count - 1
                    .Write(CDbl(plftda_Result.dSkalierung(i)))
                Next

                .Write(plftda_Result.Verschiebegruppen_bAnzahl)
                ' The group data and start displacements are written only when the group count is
                ' above zero, so a zero count leaves both out.
                If plftda_Result.Verschiebegruppen_bAnzahl > 0 Then
                    For i = 0 To plftda_arrVerschiebedaten_Original.Count - 1
                        .Write(plftda_arrVerschiebedaten_Original(i))
                    Next

                    For i = 0 To plftda_Result.arrStartverschiebungen.Count - 1
                        .Write(CSng(plftda_Result.arrStartverschiebungen(i)))
                    Next
                End If

                ' Time values are narrowed to Single, with no count before them.
                For i = 0 To plftda_Result.Zeit.Count - 1
                    .Write(CSng(plftda_Result.Zeit(i)))
                Next

                ' When Verschiebewerte is Nothing, this block is simply absent, with no marker in
                ' the stream.
                If Not plftda_Result.Verschiebewerte Is Nothing Then
                    For i = 0 To plftda_Result.Verschiebewerte.Count - 1
                        .Write(CSng(plftda_Result.Verschiebewerte(i)))
                    Next
                End If

                ' The original measuring-point displacements close the file, written in their
                ' stored type.
                For i = 0 To plftda_arrMesspunktverlagerungen_Original.Count - 1
                    .Write(plftda_arrMesspunktverlagerungen_Original(i))
                Next

                ' Close flushes the stream here, before the Using block's own Dispose runs.
                .Close()
            End With
        End Using

    End Sub


#End Region


End Class
