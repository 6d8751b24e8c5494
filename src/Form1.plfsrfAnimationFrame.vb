' Two Form1 routines: one restores saved standard-view camera settings from a binary file into the
' shared plfall_StandardView_* fields, the other redraws the current animation frame. The frame
' routine first clamps the shared frame index, then draws through the routine for the active
' process, then writes the frame time and number into the labels of both windows. All drawing
' reads plfsrf_Frames and plfsrf_iFrameNumber, so the index must be valid before any drawing
' routine runs.
Imports System.Windows.Forms.DataVisualization.Charting

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub plfsrf_ImportView(ByVal sFile As String)
        ' A missing file returns without any message.
        If Not IO.File.Exists(sFile) Then Exit Sub

        Try
            ' The file is opened read-only, and the Using block disposes the reader together with
            ' its stream.
            Dim reader As New System.IO.BinaryReader(System.IO.File.Open(sFile, IO.FileMode.Open, IO.FileAccess.Read))
            Using (reader)

                Dim sKey As String
                Dim iRead As Integer
                Dim dValue As Double

                ' The header string must match one of the twelve accepted keys after trimming; any
                ' other header ends the import silently.
                sKey = Trim(reader.ReadString)
                If sKey = "renlania GmbH plfsrf V2013.3.1.1.1.0" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.1.1.1" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.1.1.2" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.2.0" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.2.1" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.2.2" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.3.0" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.3.1" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.3.2" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.1.0" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.1.1" Or _
                    sKey = "renlania GmbH plfsrf V2013.3.1.2.1.2" Then
                Else
                    Exit Sub
                End If

                iRead = reader.ReadInt32
                ' The stored item count must be exactly 18, otherwise the user gets a warning in
                ' German or English depending on the language setting.
                If iRead <> 18 Then
                    Select Case plfall_iLanguage
                        Case eLanguage.Deutsch : MsgBox("Die angegebene Datei enthält keine Kameraeinstellungen.", MsgBoxStyle.Exclamation, synoBex)
                        Case Else : MsgBox("The specified file does not have camera settings.", MsgBoxStyle.Exclamation, synoBex)
                    End Select
                    Exit Sub
                End If


                For i = 1 To iRead

                    Select Case i
                        ' Items 1 to 8 are read only to move the stream on to the camera values;
                        ' none of them is stored in the standard view.
                        Case 1, 2, 3, 4, 5, 6, 7, 8
                            dValue = CInt(reader.ReadDouble)
                        ' Items 9 to 12 are the four rotation components in X, Y, Z, W order.
                        Case 9 : plfall_StandardView_CameraRotationX = reader.ReadDouble
                        Case 10 : plfall_StandardView_CameraRotationY = reader.ReadDouble
                        Case 11 : plfall_StandardView_CameraRotationZ = reader.ReadDouble
                        Case 12 : plfall_StandardView_CameraRotationW = reader.ReadDouble
                        Case 13 : plfall_StandardView_CameraTargetX = reader.ReadDouble
                        Case 14 : plfall_StandardView_CameraTargetY = reader.ReadDouble
                        Case 15 : plfall_StandardView_CameraTargetZ = reader.ReadDouble
                        Case 16 : plfall_StandardView_CameraDistance = reader.ReadDouble
                        Case 17 : plfall_StandardView_ZoomOut_Perspective = reader.ReadDouble
                        Case 18 : plfall_StandardView_ZoomOut_Ortho = reader.ReadDouble
                    End Select
                Next
            End Using

        Catch ex As Exception
        End Try
    End Sub


    Public Sub plfsrf_Animation_ZeichneFrame(ByVal bEinstiegbeiFrame As Boolean, _
                                             ByVal bErmittlungauswahlpunkte As Boolean)

        ' The wait cursor is set only when drawing is entered through a frame, but the cursor is
        ' reset to the default at the end in every case.
        If bEinstiegbeiFrame Then
            Me.Cursor = Cursors.WaitCursor
        End If

        ' The index is clamped into the frame array: with 50 frames, 60 becomes 49 and -3 becomes
        ' 0.
        If plfsrf_iFrameNumber > plfsrf_Frames.Length - 1 Then plfsrf_iFrameNumber = plfsrf_Frames.Length - 1
        If plfsrf_iFrameNumber < 0 Then plfsrf_iFrameNumber = 0

        ' Only the routine for the active process draws; outer and inner turning share one
        ' routine.
        If plfsrf_Verfahren = Form1.eplfsrfVerfahren.Planfraesen Then
            Call plfsrf_Planfraesen_Animation_ZeichneFrame(bEinstiegbeiFrame, bErmittlungauswahlpunkte)
        End If

        If plfsrf_Verfahren = Form1.eplfsrfVerfahren.Aussendrehen Or _
           plfsrf_Verfahren = Form1.eplfsrfVerfahren.Innendrehen Then
            Call plfsrf_Runddrehen_Animation_ZeichneFrame(bEinstiegbeiFrame, bErmittlungauswahlpunkte)
        End If

        If plfsrf_Verfahren = Form1.eplfsrfVerfahren.Plandrehen Then
            Call plfsrf_Plandrehen_Animation_ZeichneFrame(bEinstiegbeiFrame, bErmittlungauswahlpunkte)
        End If

        ' The label shows the current time and the last frame's time with three decimals, for
        ' example "1.235 s / 10.000 s".
        Form_plfsrf.LB_Time.Text = Format(plfsrf_Frames(plfsrf_iFrameNumber).time, "0.000") & " s / " & Format(plfsrf_Frames(plfsrf_Frames.Length - 1).time, "0.000") & " s"

        FormForces.LB_ForcesTime.Text = Format(plfsrf_Frames(plfsrf_iFrameNumber).time, "0.000") & " s / " & Format(plfsrf_Frames(plfsrf_Frames.Length - 1).time, "0.000") & " s"
        FormForces.LB_Frame.Text = plfsrf_iFrameNumber & " / " & plfsrf_Frames.Length - 1
        Form_plfsrf.LB_Frames.Text = plfsrf_iFrameNumber & " / " & plfsrf_Frames.Length - 1
        ' The forces window's time bar is moved only while that window is visible.
        If FormForces.Visible Then FormForces.plfsrf_SetzeZeitbalken_nachFrame(plfsrf_iFrameNumber)

        Me.Cursor = Cursors.Default
    End Sub

End Class
