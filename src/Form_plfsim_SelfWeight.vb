''' <summary>
''' Edits a per-frame table of self-weight values and writes it back into shared state on Form1. On
''' load the grid is filled from Form1.plfsim_SelfWeightLoadCase, or with zeroed rows built from
''' Form1.pla_arrResults if that list is empty. OK rebuilds that list from the grid, collects one
''' flag per row of Form_Groups' grid, saves the model file and reopens it. Window geometry is kept
''' in Form1.Position_FormplfsimSelfWeight: closing stores it and the next load restores it, while
''' Shown enlarges the window when the OK button would not fit.
''' </summary>
Public Class Form_plfsim_SelfWeight


    Private Sub Form_plfsim_SelfWeight_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Icon = Form1.Icon

        DGSelfWeight.Rows.Clear()
        ' The row count always comes from pla_arrResults.Length, so in the restore branch the
        ' stored entries fill the first rows by index.
        DGSelfWeight.Rows.Add(Form1.pla_arrResults.Length)

        ' An empty stored list gets default rows: trimmed name, the row's own index in column 1
        ' (the third result gets 2), and zero in columns 2 to 11.
        If Form1.plfsim_SelfWeightLoadCase.Count = 0 Then
            For i = 0 To Form1.pla_arrResults.Length - 1
                DGSelfWeight.Rows(i).Cells(0).Value = Trim(Form1.pla_arrResults(i).Name)
                DGSelfWeight.Rows(i).Cells(1).Value = i
                DGSelfWeight.Rows(i).Cells(2).Value = 0
                DGSelfWeight.Rows(i).Cells(3).Value = 0
                DGSelfWeight.Rows(i).Cells(4).Value = 0
                DGSelfWeight.Rows(i).Cells(5).Value = 0
                DGSelfWeight.Rows(i).Cells(6).Value = 0
                DGSelfWeight.Rows(i).Cells(7).Value = 0
                DGSelfWeight.Rows(i).Cells(8).Value = 0
                DGSelfWeight.Rows(i).Cells(9).Value = 0
                DGSelfWeight.Rows(i).Cells(10).Value = 0
                DGSelfWeight.Rows(i).Cells(11).Value = 0
            Next

        Else
            ' Column order here must match the reads in CB_OK_Click, because each column is saved
            ' and restored by position.
            For i = 0 To Form1.plfsim_SelfWeightLoadCase.Count - 1

                DGSelfWeight.Rows(i).Cells(0).Value = (Form1.plfsim_SelfWeightLoadCase(i).Name)
                DGSelfWeight.Rows(i).Cells(1).Value = (Form1.plfsim_SelfWeightLoadCase(i).iframe)
                DGSelfWeight.Rows(i).Cells(2).Value = (Form1.plfsim_SelfWeightLoadCase(i).DX)
                DGSelfWeight.Rows(i).Cells(3).Value = (Form1.plfsim_SelfWeightLoadCase(i).DY)
                DGSelfWeight.Rows(i).Cells(4).Value = (Form1.plfsim_SelfWeightLoadCase(i).DZ)

                DGSelfWeight.Rows(i).Cells(5).Value = (Form1.plfsim_SelfWeightLoadCase(i).X0)
                DGSelfWeight.Rows(i).Cells(6).Value = (Form1.plfsim_SelfWeightLoadCase(i).Y0)
                DGSelfWeight.Rows(i).Cells(7).Value = (Form1.plfsim_SelfWeightLoadCase(i).Z0)

                DGSelfWeight.Rows(i).Cells(8).Value = (Form1.plfsim_SelfWeightLoadCase(i).X1)
                DGSelfWeight.Rows(i).Cells(9).Value = (Form1.plfsim_SelfWeightLoadCase(i).Y1)
                DGSelfWeight.Rows(i).Cells(10).Value = (Form1.plfsim_SelfWeightLoadCase(i).Z1)
                DGSelfWeight.Rows(i).Cells(11).Value = (Form1.plfsim_SelfWeightLoadCase(i).DA)
            Next
        End If

        '-------------------------------------------------------------------------------
        'Abmessungen der Form
        '-------------------------------------------------------------------------------
        With Form1
            ' IsValid is only set in FormClosing, so the first opening in a session takes the
            ' default branch.
            If .Position_FormplfsimSelfWeight.IsValid Then
                Me.Width = .Position_FormplfsimSelfWeight.Width
                Me.Height = .Position_FormplfsimSelfWeight.Height
                Me.Location = New Point(.Position_FormplfsimSelfWeight.Left, .Position_FormplfsimSelfWeight.Top)
                Me.StartPosition = FormStartPosition.Manual

            Else
                Me.Width = Me.MinimumSize.Width
                Me.Height = Me.MinimumSize.Height
                Me.StartPosition = FormStartPosition.CenterParent
                ' The client area is sized to reach the margin past the OK button's bottom-right
                ' corner, e.g. OK at X 400 with width 80 and margin 10 gives a client width of
                ' 490; MinimumSize then locks in the resulting outer size.
                Me.ClientSize = New Size(Me.CB_OK.Location.X + Me.CB_OK.Width + .plfall_WindowMargin, Me.CB_OK.Location.Y + Me.CB_OK.Height + .plfall_WindowMargin)
                Me.MinimumSize = New Size(Me.Width, Me.Height)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Both lists are cleared before they are rebuilt, so confirming twice replaces the entries
    ''' rather than appending duplicates; each cell value is converted implicitly to the matching
    ''' structure field.
    ''' </summary>
    Private Sub CB_OK_Click(sender As Object, e As EventArgs) Handles CB_OK.Click
        Form1.plfsim_isSelfWeight = True
        Form1.plfsim_SelfWeightLoadCase.Clear()
        Form1.plfsim_SelfWeightMoveParts.Clear()
        For i = 0 To DGSelfWeight.Rows.Count - 1
            Dim struc As New Form1.struc_SelfWeightLoadCase
            With struc
                .Name = DGSelfWeight.Rows(i).Cells(0).Value
                .iframe = DGSelfWeight.Rows(i).Cells(1).Value
                .DX = DGSelfWeight.Rows(i).Cells(2).Value
                .DY = DGSelfWeight.Rows(i).Cells(3).Value
                .DZ = DGSelfWeight.Rows(i).Cells(4).Value

                .X0 = DGSelfWeight.Rows(i).Cells(5).Value
                .Y0 = DGSelfWeight.Rows(i).Cells(6).Value
                .Z0 = DGSelfWeight.Rows(i).Cells(7).Value

                .X1 = DGSelfWeight.Rows(i).Cells(8).Value
                .Y1 = DGSelfWeight.Rows(i).Cells(9).Value
                .Z1 = DGSelfWeight.Rows(i).Cells(10).Value
                .DA = DGSelfWeight.Rows(i).Cells(11).Value

            End With
            Form1.plfsim_SelfWeightLoadCase.Add(struc)
        Next
        ' Reads column 0 of the Form_Groups grid, one Boolean per row in row order; an empty cell
        ' (Nothing) converts to False.
        For i = 0 To Form_Groups.DG_Groups.Rows.Count - 1
            Form1.plfsim_SelfWeightMoveParts.Add(CType(Form_Groups.DG_Groups.Rows(i).Cells(0).Value, Boolean))
        Next
        'Rückschreiben der CAD-Datei--------------------------------------------------
        Me.Cursor = Cursors.WaitCursor
        ' The file is saved before the viewport is cleared and the same file is reopened, so the
        ' reload reads back the values just written.
        Form1.plfsim_SaveFile(Form1.plfall_sModelFile)

        'FileOpen---------------------------------------------------------------------
        Form1.VP.Entities.Clear()
        Form1.Reset_All()
        Form1.plfsim_OpenFile(Form1.plfall_sModelFile, Form1.eNormalsCorrection.None)
        Me.Cursor = Cursors.Default
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only clears the flag and closes; the stored lists and the model file are left as they were.
    ''' </summary>
    Private Sub CB_DeleteFlag_Click(sender As Object, e As EventArgs) Handles CB_DeleteFlag.Click
        Form1.plfsim_isSelfWeight = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' With zero or one row there is nothing to copy from the first row.
    ''' </summary>
    Private Sub CB_FirstPivotPointForAll_Click(sender As Object, e As EventArgs) Handles CB_FirstPivotPointForAll.Click
        If DGSelfWeight.Rows.Count <= 1 Then Exit Sub

        ' Only columns 5 to 10 are copied from the first row to every later row; name, index,
        ' columns 2 to 4 and column 11 stay per row.
        For j = 1 To DGSelfWeight.Rows.Count - 1
            DGSelfWeight.Rows(j).Cells(5).Value = DGSelfWeight.Rows(0).Cells(5).Value
            DGSelfWeight.Rows(j).Cells(6).Value = DGSelfWeight.Rows(0).Cells(6).Value
            DGSelfWeight.Rows(j).Cells(7).Value = DGSelfWeight.Rows(0).Cells(7).Value

            DGSelfWeight.Rows(j).Cells(8).Value = DGSelfWeight.Rows(0).Cells(8).Value
            DGSelfWeight.Rows(j).Cells(9).Value = DGSelfWeight.Rows(0).Cells(9).Value
            DGSelfWeight.Rows(j).Cells(10).Value = DGSelfWeight.Rows(0).Cells(10).Value
        Next
    End Sub

    Private Sub Form_plfsim_SelfWeight_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        '-------------------------------------------------------------------------------
        '### Abbruch per Escape ---------------------------------------------------####
        '-------------------------------------------------------------------------------
        If e.KeyCode = Keys.Escape Then
            Me.Close()
            Exit Sub
        End If
    End Sub

    Private Sub Form_plfsim_SelfWeight_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        With Me
            ' A restored size can be smaller than the layout needs, so the window grows to fit OK
            ' plus the margin and MinimumSize is raised to the new outer size; a window that is
            ' already large enough is left unchanged.
            If .ClientSize.Width < Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin Or .ClientSize.Height < Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin Then
                .ClientSize = New Size(Me.CB_OK.Location.X + Me.CB_OK.Width + Form1.plfall_WindowMargin, Me.CB_OK.Location.Y + Me.CB_OK.Height + Form1.plfall_WindowMargin)
                .MinimumSize = New Size(.Width, .Height)
                .Width = .MinimumSize.Width
                .Height = .MinimumSize.Height
            End If
        End With
    End Sub

    ''' <summary>
    ''' Every close path (OK, delete flag, Escape, title bar) passes through here, so the last
    ''' geometry is always stored and marked valid for the next load.
    ''' </summary>
    Private Sub Form_plfsim_SelfWeight_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'Verschieben/schrumpfen der Form
        With Form1
            .Position_FormplfsimSelfWeight.Left = Me.Location.X
            .Position_FormplfsimSelfWeight.Top = Me.Location.Y
            .Position_FormplfsimSelfWeight.Width = Me.Width
            .Position_FormplfsimSelfWeight.Height = Me.Height
            .Position_FormplfsimSelfWeight.IsValid = True
        End With
    End Sub

End Class
