Imports synoBex

''' <summary>
''' Starts synoBex's main window the way the program does: the default instance of Form1 is shown,
''' so its Load (settings, language, toolbar) and Shown (placeholder scene) run. The quick-start
''' questions of a first start and of a first open are answered beforehand in the settings, so no
''' modal box appears.
''' </summary>
Module App

    Function Start() As Form1
        ' Windows a test left open are closed with the main window, and every test starts from the
        ' default settings.
        For Each w As Form In Application.OpenForms.Cast(Of Form).Reverse.ToList
            w.Close()
        Next
        Global.synoBex.My.MyProject.Forms.Form1 = Nothing
        With Global.synoBex.My.MySettings.Default
            .Reset()
            .plfall_bFirstOpen = False
            .plfsim_bFirstOpen = False
            .plfmod_bFirstOpen = False
            .plftda_bFirstOpen = False
            .plfsrf_bFirstOpen = False
            .plftmp_bFirstOpen = False
        End With
        Dim f As Form1 = Global.synoBex.My.MyProject.Forms.Form1
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Starts the program and opens the file as the side menu's Open does after its dialog.</summary>
    Function Open(sFile As String) As Form1
        Dim f As Form1 = Start()
        f.plfall_Oeffnen(sFile, True)
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>A new empty folder for one test's files.</summary>
    Function TempDir() As String
        Dim s As String = Path.Combine(Path.GetTempPath(), "synoBex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(s)
        Return s
    End Function

End Module
