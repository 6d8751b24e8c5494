Imports synoBex

<Collection("UI")>
Public Class PlfsrfTests

    Private Shared ReadOnly Property Panel As Form_plfsrf
        Get
            Return Global.synoBex.My.MyProject.Forms.Form_plfsrf
        End Get
    End Property

    Private Shared Function OpenFile(write As Action(Of String)) As Form1
        Dim s As String = Path.Combine(App.TempDir(), "surface.plfsrf")
        write(s)
        Return App.Open(s)
    End Function

    <Fact>
    Public Sub MilledSurfaceOpensWithGridColoursRulersAndPanel()
        Dim f As Form1 = OpenFile(AddressOf PlfsrfFiles.WriteMilling)
        Assert.Equal(Form1.eplfsrfVerfahren.Planfraesen, f.plfsrf_Verfahren)
        Assert.Equal(8, f.plfsrf_X_X.Length)
        Assert.Equal(4, f.plfsrf_Y_TH.Length)
        ' Quad (i, j) = (3, 2) starts at vertex 4 * (3 * 3 + 2) at grid point (3, 2).
        Dim v = f.plfsrf_VBOVertexData(4 * (3 * 3 + 2))
        Dim h As Integer = PlfsrfFiles.MillHeight(3, 2)
        Assert.Equal(30.0F, v.x)
        Assert.Equal(20.0F, v.y)
        Assert.Equal(-PlfsrfFiles.DeformationFactor * h / 65536, v.z, 4)
        Assert.Equal(f.plfsrf_Colors_R(CInt(h * 255.0 / 65536)), v.col_r)
        ' Rulers: 70 mm along X and 30 mm along Y, shown while no animation runs.
        Assert.Equal(70, f.plfsrf_Planfraesen_ScaleX_mm)
        Assert.Equal(30, f.plfsrf_Planfraesen_ScaleY_mm)
        Assert.True(f.VP.Entities(4).Visible And f.VP.Entities(5).Visible)
        Assert.True(Panel.Visible)
        Assert.False(Panel.CB_Switch.Visible)
    End Sub

End Class
