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

    ''' <summary>What the Import Texture handlers set once a file is chosen.</summary>
    Private Shared Function ImportTexture(ByVal file As String) As Action
        Return Sub()
                   NewTexture = file
                   TextureLoaded = True
               End Sub
    End Function

    ''' <summary>What the Save As handler sets once a file is chosen.</summary>
    Private Shared Function SaveAs(ByVal file As String) As Action
        Return Sub()
                   SaveTexLoc = file
                   SaveTexture = True
               End Sub
    End Function

    ''' <summary>Writes a 3x2 image of distinct colours and returns its full path.</summary>
    Private Shared Function MakeImage(ByVal name As String, ByVal format As Imaging.ImageFormat) As String
        Using image As New Bitmap(3, 2)
            For x = 0 To 2
                For y = 0 To 1
                    image.SetPixel(x, y, Color.FromArgb(255, x * 100, y * 200, 50))
                Next
            Next
            image.Save(name, format)
        End Using
        Return Path.GetFullPath(name)
    End Function

    Private Shared Function Pixels(ByVal file As String) As Integer()
        Using stream As New FileStream(file, FileMode.Open), image As New Bitmap(stream)
            Return (From y In Enumerable.Range(0, image.Height) From x In Enumerable.Range(0, image.Width) Select image.GetPixel(x, y).ToArgb()).ToArray()
        End Using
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

    <Fact>
    Public Sub ImportTexturePutsTheImageOnTheMesh()
        Dim bmp = MakeImage("import.bmp", Imaging.ImageFormat.Bmp)
        RunProgram(ImportTexture(bmp))
        Assert.Contains("Texture Texture loaded from " & bmp & ": 3x2", DebugLog())
        Assert.Equal(Globals.GetTex("Texture"), Mesh.GetTexture(1))
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheTextureInTheFormatOfItsExtension()
        Dim png = MakeImage("save.png", Imaging.ImageFormat.Png)
        Dim tif = Path.GetFullPath("save.tif")
        File.Delete(tif)
        RunProgram(ImportTexture(png), SaveAs(tif))
        Assert.Equal(Pixels(png), Pixels(tif))
        Using stream As New FileStream(tif, FileMode.Open), saved = Image.FromStream(stream)
            Assert.Equal(Imaging.ImageFormat.Tiff, saved.RawFormat)
        End Using
    End Sub

    <Fact>
    Public Sub TextureSavedAsDdsLoadsAgainWithItsPixels()
        Dim png = MakeImage("dds.png", Imaging.ImageFormat.Png)
        Dim dds = Path.GetFullPath("saved.dds"), again = Path.GetFullPath("again.png")
        RunProgram(ImportTexture(png), SaveAs(dds), ImportTexture(dds), SaveAs(again))
        Assert.Equal(Pixels(png), Pixels(again))
    End Sub
End Class
