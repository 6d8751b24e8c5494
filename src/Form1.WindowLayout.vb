' Keeps the floating tool windows lined up over Panel1 and fills the groups and results grids. It
' also rescales the sidebar icons and the viewport's progress font. Moving or resizing the main
' form triggers FormPosition_geaendert or FormGroesse_geaendert. Each one converts Panel1 client
' points to screen coordinates for every visible overlay form, and caps the result and group
' tables at iResultsHeight and iGroupsHeight. Grid filling reads the shared arrays pla_arrGroups
' and pla_arrResults, picks the group name column by plfall_iLanguage, and ends by clearing
' bDataGridsGetFilled.
Imports System.Environment
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Windows.Forms
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Security.Permissions
Imports System.Threading.Thread

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds both grids from scratch. A group row is the bShow checkbox plus the trimmed name in
    ''' the current language. A result row is the trimmed name with one leading space.
    ''' </summary>
    Sub plfsim_Fill_DataGrids()
        'Filling DataGrids from pla_arrResults and pla_arrGroups

        Dim I As Integer = 0

        ' Clearing first keeps repeated calls, such as after a view change, from stacking
        ' duplicate rows.
        Form_Groups.DG_Groups.Rows.Clear()     'Delete the row for filling after changing into new view
        Form_Results.DG_Results.Rows.Clear()     'Delete the row for filling after changing into new view
        ' A Nothing array leaves its grid empty instead of failing in UBound.
        If Not pla_arrGroups Is Nothing Then
            For I = 0 To UBound(pla_arrGroups)

                ' Only English and German are handled, so any other language value adds no group
                ' rows, while result rows are still added.
                If plfall_iLanguage = eLanguage.Englisch Then
                    Form_Groups.DG_Groups.Rows.Add(pla_arrGroups(I).bShow, Trim(pla_arrGroups(I).Name_Englisch))     'Import of Group-names from pla_arrGroups
                End If

                If plfall_iLanguage = eLanguage.Deutsch Then
                    Form_Groups.DG_Groups.Rows.Add(pla_arrGroups(I).bShow, Trim(pla_arrGroups(I).Name_Deutsch))     'Import of Group-names from pla_arrGroups
                End If
            Next I
        End If

        If Not pla_arrResults Is Nothing Then
            For I = 0 To UBound(pla_arrResults)
                Form_Results.DG_Results.Rows.Add(" " + Trim(pla_arrResults(I).Name))     'Import of Results-names from pla_arrResults
            Next I
        End If

        ' The flag is reset even when both arrays were Nothing and nothing was added.
        bDataGridsGetFilled = False
    End Sub

    ''' <summary>
    ''' The overlay forms are positioned in screen coordinates, so they must be re-placed whenever
    ''' the main window moves.
    ''' </summary>
    Private Sub Form1_LocationChanged(sender As Object, e As EventArgs) Handles Me.LocationChanged

        FormPosition_geaendert()

    End Sub

    ''' <summary>
    ''' A size change also changes the space the overlay forms and sidebar icons can use.
    ''' </summary>
    Private Sub Form1_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged

        FormGroesse_geaendert()

    End Sub

    ''' <summary>
    ''' Re-places each visible overlay form without rescaling icons. Unlike the resize handler, the
    ''' toolbar offset here has no extra 8 pixels, the groups table's bottom gap is
    ''' plfsrf_Punktgroesse, and Form_plfsrf.ptLast is reset.
    ''' </summary>
    Public Sub FormPosition_geaendert()

        Dim ptFormsLocation As Point

        Dim iDiff_Form_Viewport, iDiff_Form_Top As Integer

        Dim iResulttableHeight As Integer

        Dim iGrouptableHeight As Integer

        Dim ptFormFRFLocation As Point

        Dim ptFormplfsrfLocation As Point

        Dim ptFormForcesLocation As Point

        Dim ptFormVibrationsLocation As Point

        Me.MinimumSize = New Size(iFormMinimumWidth, iFormMinimumHeight)

        ' Vertical space kept clear for the coordinate system icon plus a 24 pixel margin.
        iDiff_Form_Top = VP.CoordinateSystemIcon.GetBounds(VP.Viewports(0)).Height + 24
        ' By default the overlay forms start below the viewport toolbar, so its height is the
        ' downward offset.
        iDiff_Form_Viewport = VP.ToolBar.GetBounds(VP.Viewports(0)).Height

        'ResultForms
        '-----------

        If Form_Results.Visible Then

            ' If a form is narrower than half the width the toolbar leaves free, minus 16, it fits
            ' beside the toolbar and needs no offset. Example: VP 1000 wide and toolbar 300 give
            ' 350-16=334, so a 300 wide form gets offset 0. Once zeroed, the offset stays 0 for
            ' the forms handled after it.
            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > Form_Results.Width Then
                iDiff_Form_Viewport = 0
            End If

            ' Example: Panel1 800, top reserve 64 and toolbar offset 40 give 800-64-40-24=672. The
            ' Double from "/" is rounded on assignment to Integer.
            iResulttableHeight = (Panel1.Height - iDiff_Form_Top - iDiff_Form_Viewport - 8 - 8 - 8) / 1

            If iResulttableHeight > iResultsHeight Then
                iResulttableHeight = iResultsHeight
            End If

            Form_Results.Height = iResulttableHeight

            ' PointToScreen turns the 8 pixel panel margin into the screen point the separate form
            ' window needs.
            ptFormsLocation = Me.Panel1.PointToScreen(New Point(8, 8 + iDiff_Form_Viewport))
            Form_Results.Location = ptFormsLocation

        End If

        'Groups
        '------

        If Form_Groups.Visible Then

            ' The groups table is anchored at the bottom right, so only the top reserve and the
            ' margins are subtracted, not the toolbar offset.
            iGrouptableHeight = (Panel1.Height - iDiff_Form_Top - 8 - 8 - 8) / 1

            If iGrouptableHeight > iGroupsHeight Then       '#118: Anpassung von Result- und GroupsTabelle an den freizustellenden Placht
                iGrouptableHeight = iGroupsHeight
            End If

            Form_Groups.Height = iGrouptableHeight

            Dim ptPanelLocation As Point = Me.Panel1.PointToScreen(New Point(0, 0))
            ' Right-aligns the form with the viewport's right edge, leaving an 8 pixel gap.
            ptPanelLocation.X += VP.Width - Form_Groups.Width - 8
            ptPanelLocation.Y += Panel1.Height - iGrouptableHeight - plfsrf_Punktgroesse

            Form_Groups.Location = ptPanelLocation

        End If

        'FRF-Forms
        '---------

        If FormFRF.Visible Then

            ptFormFRFLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > FormFRF.Width Then
                iDiff_Form_Viewport = 0
            End If

            FormFRF.Location = New Point(ptFormFRFLocation.X, ptFormFRFLocation.Y + iDiff_Form_Viewport)    'Location for forms

            ' The direct frequency label is emptied every time the window moves.
            FormFRF.Label_DirectFrequency.Text = ""

        End If

        'plfsrf-Forms
        '------------

        If Form_plfsrf.Visible Then

            ' ptLast is set to (-1,-1) on every move while the form is visible. The resize handler
            ' does not do this.
            Form_plfsrf.ptLast.X = -1
            Form_plfsrf.ptLast.Y = -1

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > Form_plfsrf.Width Then
                iDiff_Form_Viewport = 0
            End If

            ptFormplfsrfLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            Form_plfsrf.Location = New Point(ptFormplfsrfLocation.X, ptFormplfsrfLocation.Y + iDiff_Form_Viewport)    'Location for form

        End If

        'FormForces
        '----------

        If FormForces.Visible Then

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > FormForces.Width Then
                iDiff_Form_Viewport = 0
            End If

            ptFormForcesLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            FormForces.Location = New Point(ptFormForcesLocation.X, ptFormForcesLocation.Y + iDiff_Form_Viewport)    'Location for forms

        End If

        'FormVibration
        '-------------

        If FormVibration.Visible Then

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > FormVibration.Width Then
                iDiff_Form_Viewport = 0
            End If

            ptFormVibrationsLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            FormVibration.Location = New Point(ptFormVibrationsLocation.X, ptFormVibrationsLocation.Y + iDiff_Form_Viewport)    'Location for forms

        End If

        'FormTemperatures
        '----------------

        If Form_Temperatures.Visible Then

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > Form_Temperatures.Width Then
                iDiff_Form_Viewport = 0
            End If

            Dim ptFormTemperaturesLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            Form_Temperatures.Location = New Point(ptFormTemperaturesLocation.X, ptFormTemperaturesLocation.Y + iDiff_Form_Viewport)    'Location for forms

        End If

    End Sub

    ''' <summary>
    ''' Does the same placement as FormPosition_geaendert but first rescales the progress font and
    ''' the sidebar icons. Results and FRF forms are placed only when exactly one of the two is
    ''' visible.
    ''' </summary>
    Public Sub FormGroesse_geaendert()

        Dim ptFormsLocation As Point

        Dim iDiff_Form_Viewport, iDiff_Form_Top As Integer

        Dim iMax_Sidebar_Height As Integer

        Dim iCounters_In_float As Double

        Dim iCounters_Out As Double

        Dim padIcons As Padding

        Dim iHeight_Form_Vieport As Double

        Dim iSideIcon_Width_Counter As Double

        Dim size1 As Size

        Dim iSideIconHeight As Integer

        Dim iResulttableHeight As Integer

        Dim ptFormGroupsLocation As Point

        Dim iGrouptableHeight As Integer

        Dim ptFormFRFLocation As Point

        Dim ptFormplfsrfLocation As Point

        Dim ptFormForcesLocation As Point

        Dim ptFormVibrationsLocation As Point

        Dim fTextSize As Double

        Me.MinimumSize = New Size(iFormMinimumWidth, iFormMinimumHeight)

        fTextSize = VP.Height
        If VP.Width < fTextSize Then
            fTextSize = VP.Width
        End If

        ' A quadratic of the smaller viewport side. Example: 800 gives -12.8+94.16-40=41.36,
        ' stored as 41, before clamping to 24..128.
        iSideIconHeight = -0.00002 * fTextSize * fTextSize + 0.1177 * fTextSize - 40

        If iSideIconHeight < 24 Then
            iSideIconHeight = 24
        End If

        If iSideIconHeight > 128 Then
            iSideIconHeight = 128
        End If

        ' Static keeps the previous font between calls so it can be disposed once the viewport
        ' holds the new one.
        Static fntProgress As Font
        Dim fntOld As Font = fntProgress
        ' The font's pixel height is twice the computed size. Example: 41 gives an 82 pixel font.
        fntProgress = New Font("Arial", iSideIconHeight * 2, FontStyle.Regular, GraphicsUnit.Pixel)
        VP.ProgressbarTextFont = fntProgress
        If fntOld IsNot Nothing Then fntOld.Dispose()


        'Sidebar
        '-------

        iMax_Sidebar_Height = Me.ClientSize.Height

        iSideIcon_Width_Counter = 8.5     'Breite der Symbole ohne Ränder

        iCounters_In_float = 6

        padIcons = New Padding(0, 2, 0, 2)     'Wert für Größenanpassung der oberen und unteren Ränder der einzelnen Symbole

        iCounters_Out = 8     'Anzahl der Symbole

        ' (8.5+6)*8+16=132 pixels are reserved before the per-icon height is computed.
        iHeight_Form_Vieport = (iSideIcon_Width_Counter + iCounters_In_float) * iCounters_Out + 16     'Total-Höhe der Form-Symbole

        ' Overwrites the font-based value; from here on only the client height counts. Example:
        ' client height 900 gives floor(768/14.5)=52.
        iSideIconHeight = Math.Floor((iMax_Sidebar_Height - iHeight_Form_Vieport) / (iSideIcon_Width_Counter + iCounters_In_float))     'Größenberechnung der Form-Symbole

        If iSideIconHeight < 24 Then
            iSideIconHeight = 24    'Mindestwert 24 (entspricht Größe 32)
        End If

        If iSideIconHeight > 128 Then
            iSideIconHeight = 128
        End If

        ' Square scaling size, so the 128x128 resource images are drawn at iSideIconHeight on both
        ' axes.
        size1 = New Size(iSideIconHeight, iSideIconHeight)

        TSMSide_Open.Padding = padIcons
        TSMSide_Save.Padding = padIcons
        TSMSide_SaveAs.Padding = padIcons
        TSMSide_Settings.Padding = padIcons
        TSMSide_Exit.Padding = padIcons
        TSM_ImportMOD.Padding = padIcons
        TSM_ImportPLA.Padding = padIcons
        TSM_Importplfsrf.Padding = padIcons
        TSM_PresentationMode.Padding = padIcons

        MenuStrip2.ImageScalingSize = size1

        ' Images are reassigned on every resize together with the new ImageScalingSize.
        TSMSide_Open.Image = My.Resources.Resources.Icon_Open_128x128
        TSMSide_Save.Image = My.Resources.Resources.Icon_Save_128x128
        TSMSide_SaveAs.Image = My.Resources.Resources.Icon_SaveAs_128x128
        TSMSide_Settings.Image = My.Resources.Resources.Icon_Settings_128x128
        TSMSide_Exit.Image = My.Resources.Resources.Icon_Close128x128
        TSM_ImportMOD.Image = My.Resources.Resources.Icon_More_128x128
        TSM_ImportPLA.Image = My.Resources.Resources.Icon_More_128x128
        TSM_Importplfsrf.Image = My.Resources.Resources.Icon_More_128x128
        TSM_PresentationMode.Image = My.Resources.Resources.Icon_PresentationMode

        ' Leaves 2.21 icon heights of width to the right of the splitter. The guard stops a
        ' negative distance on narrow windows. Example: width 1200 and icon 52 give 1200-114.92,
        ' stored as 1085.
        If SplitContainer1.Width > 2.21 * iSideIconHeight Then
            SplitContainer1.SplitterDistance = SplitContainer1.Width - (2.21 * iSideIconHeight)
        End If


        'Forms
        '-----

        iDiff_Form_Top = VP.CoordinateSystemIcon.GetBounds(VP.Viewports(0)).Height + 24
        ' The toolbar offset here includes an extra 8 pixel gap below the toolbar.
        iDiff_Form_Viewport = VP.ToolBar.GetBounds(VP.Viewports(0)).Height + 8

        'ResultForms
        '-----------

        If Form_Results.Visible And Not FormFRF.Visible Then

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > Form_Results.Width Then
                iDiff_Form_Viewport = 0
            End If

            ' Example: Panel1 800, top reserve 64 and offset 48 give 800-64-48-24=664 before the
            ' iResultsHeight cap.
            iResulttableHeight = Panel1.Height - iDiff_Form_Top - iDiff_Form_Viewport - 8 - 8 - 8

            If iResulttableHeight > iResultsHeight Then       '#118: Größenanpassung von Result- und GroupsTabelle an den freizustellenden Platz
                iResulttableHeight = iResultsHeight
            End If

            Form_Results.Height = iResulttableHeight

            ptFormsLocation = Me.Panel1.PointToScreen(New Point(8, 8 + iDiff_Form_Viewport))
            Form_Results.Location = ptFormsLocation

        End If

        'Groups
        '------

        If Form_Groups.Visible Then

            ' On resize the group table height subtracts the view cube icon's height instead of
            ' the coordinate icon reserve.
            iGrouptableHeight = (Panel1.Height - VP.ViewCubeIcon.GetBounds(VP.Viewports(0)).Height - 8 - 8 - 8) / 1

            If iGrouptableHeight > iGroupsHeight Then       '#118: Größenanpassung von Result- und GroupsTabelle an den freizustellenden Platz
                iGrouptableHeight = iGroupsHeight
            End If

            Form_Groups.Height = iGrouptableHeight

            ptFormGroupsLocation = Me.Panel1.PointToScreen(New Point(0, 0))
            ptFormGroupsLocation.X += VP.Width - Form_Groups.Width - 8
            ' Bottom gap of 8 pixels, where the move handler uses plfsrf_Punktgroesse.
            ptFormGroupsLocation.Y += Panel1.Height - iGrouptableHeight - 8

            Form_Groups.Location = ptFormGroupsLocation

        End If

        'FRF-Forms
        '---------

        If Not Form_Results.Visible And FormFRF.Visible Then

            ' Reached only when FRF is shown and the results form is hidden. If both are visible,
            ' neither is moved on resize.
            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > FormFRF.Width Then
                iDiff_Form_Viewport = 0
            End If

            ptFormFRFLocation = Me.Panel1.PointToScreen(New Point(8, 8))
            FormFRF.Location = New Point(ptFormFRFLocation.X, ptFormFRFLocation.Y + iDiff_Form_Viewport)    'Location for forms

            FormFRF.Label_DirectFrequency.Text = ""

        End If

        'plfsrf-Forms
        '------------

        If Form_plfsrf.Visible Then

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > Form_plfsrf.Width Then
                iDiff_Form_Viewport = 0
            End If

            ptFormplfsrfLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            Form_plfsrf.Location = New Point(ptFormplfsrfLocation.X, ptFormplfsrfLocation.Y + iDiff_Form_Viewport)    'Location for form

        End If

        'FormForces
        '----------

        If FormForces.Visible Then

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > FormForces.Width Then
                iDiff_Form_Viewport = 0
            End If

            ptFormForcesLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            FormForces.Location = New Point(ptFormForcesLocation.X, ptFormForcesLocation.Y + iDiff_Form_Viewport)    'Location for forms

        End If

        'FormVibration
        '-------------

        If FormVibration.Visible Then

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > FormVibration.Width Then
                iDiff_Form_Viewport = 0
            End If

            ptFormVibrationsLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            FormVibration.Location = New Point(ptFormVibrationsLocation.X, ptFormVibrationsLocation.Y + iDiff_Form_Viewport)    'Location for forms

        End If

        'FormTemperatures
        '----------------

        If Form_Temperatures.Visible Then

            If (VP.Width - VP.ToolBar.GetBounds(VP.Viewports(0)).Width) \ 2 - 16 > Form_Temperatures.Width Then
                iDiff_Form_Viewport = 0
            End If

            ' Reuses the vibration form's point variable to hold the temperatures form position.
            ptFormVibrationsLocation = Me.Panel1.PointToScreen(New Point(8, 8))

            Form_Temperatures.Location = New Point(ptFormVibrationsLocation.X, ptFormVibrationsLocation.Y + iDiff_Form_Viewport)    'Location for forms

        End If

        ' A visible screenshot form is closed on any resize, and view_Screenshot_End runs after
        ' it.
        If Form_Screenshot.Visible Then
            Form_Screenshot.Close()
            view_Screenshot_End()
        End If

    End Sub

    ''' <summary>
    ''' Gives the viewport keyboard focus on hover and clears the group selection. It returns early
    ''' while the groups context menu is visible or while the mouse is over any import menu
    ''' dropdown.
    ''' </summary>
    Private Sub VP_MouseEnter(sender As Object, e As EventArgs) Handles VP.MouseEnter

        If Form_Groups.ContextMenuStrip_Groups.Visible Then
            Exit Sub
        End If

        If TSM_ImportPLA.IsOnDropDown Then
            Exit Sub
        End If

        If TSM_ImportMOD.IsOnDropDown Then
            Exit Sub
        End If

        If TSM_Importplfsrf.IsOnDropDown Then
            Exit Sub
        End If

        VP.Focus()
        ' Clearing the selection means a later mouse action in the viewport starts with no group
        ' row selected.
        Form_Groups.DG_Groups.ClearSelection()

    End Sub

End Class
