''' <summary>
''' Each test runs the program as it joins itself: the default frmMain is shown, its Shown handler
''' calls Render, and Main_Loop runs the steps that a test gives, one a timer tick between passes.
''' </summary>
Public Class ProgramTests

    Private Shared ReadOnly Property Main As frmMain
        Get
            Return Global.Construct_Skinning_Utility.My.Forms.frmMain
        End Get
    End Property

    ''' <summary>
    ''' Runs the steps, then ends Main_Loop with DoLoop = False, and returns the form after closing it.
    ''' The form stays shown until then, as Main_Loop ends the process when it is hidden.
    ''' </summary>
    Private Shared Function RunProgram(ByVal ParamArray steps() As Action) As frmMain
        Dim timer As New Timer With {.Interval = 150}
        Dim done = 0
        AddHandler timer.Tick, Sub()
                                   If done < steps.Length Then
                                       steps(done)()
                                       done += 1
                                   Else
                                       timer.Stop()
                                       DoLoop = False
                                   End If
                               End Sub
        timer.Start()
        Dim form = Main
        form.Show()
        Application.DoEvents()
        form.Close()
        Return form
    End Function

    Private Shared Function DebugLog() As String
        Return File.ReadAllText("debug.txt")
    End Function

    <Fact>
    Public Sub StartLoadsTheDefaultTextureAndModelAndShowsTheFrameRate()
        Dim form = RunProgram(Sub()
                              End Sub)
        Assert.Contains("Texture Texture loaded from textures\masterchief.dds: 8x8", DebugLog())
        Assert.Contains("Mesh loaded from models\masterchief.3ds: 4 vertices, 2 faces", DebugLog())
        Assert.Equal(Globals.GetTex("Texture"), Mesh.GetTexture(0))
        Assert.InRange(CInt(form.lblfps.Text), 1, 61)
        Assert.Equal("Render mode: Solid", form.lblrendertype.Text)
    End Sub

    <Fact>
    Public Sub AboutOpensTheAboutWindow()
        Dim about As frmAbout = Nothing
        RunProgram(Sub() Main.AboutToolStripMenuItem.PerformClick(), Sub() about = Global.Construct_Skinning_Utility.My.Forms.frmAbout)
        Assert.True(about.Visible)
        Assert.Equal("Construct Skinning Utility", about.lbltitle.Text)
        about.btnOK.PerformClick()
        Assert.True(about.IsDisposed)
    End Sub
End Class
