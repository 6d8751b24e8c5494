Imports synoBex

''' <summary>
''' Starts synoBex's main window the way the program does: the default instance of Form1 is shown,
''' so its Load (settings, language, toolbar) and Shown (placeholder scene) run. The quick-start
''' question of a first start is answered beforehand in the settings, so no modal box appears.
''' </summary>
Module App

    Function Start() As Form1
        Dim f As Form1 = Global.synoBex.My.MyProject.Forms.Form1
        If f.Visible Then f.Close()
        Global.synoBex.My.MyProject.Forms.Form1 = Nothing
        Global.synoBex.My.MySettings.Default.plfall_bFirstOpen = False
        f = Global.synoBex.My.MyProject.Forms.Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

End Module
