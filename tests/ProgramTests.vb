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
        ' A Windows Forms timer ticks on the UI thread only while messages are pumped, so each
        ' step runs between passes of the render loop and never during one.
        Dim timer As New Timer With {.Interval = 150}
        ' done both counts the steps run and indexes the next one. The tick after the last step
        ' stops the timer and clears DoLoop, so N steps end the loop on tick N+1; with no steps,
        ' it ends on the first tick, about 150 ms in.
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
        ' Main is the default instance, so the form shown here is the same one the steps and the
        ' test's asserts reach through Main.
        Dim form = Main
        form.Show()
        ' Pumps the pending messages, among them the Shown event whose handler starts the render
        ' loop, so this call comes back only after the loop has ended.
        Application.DoEvents()
        ' The loop has stopped before the form is closed, so hiding it no longer ends the process;
        ' the test can still read the returned form's labels.
        form.Close()
        Return form
    End Function

    Private Shared Function DebugLog() As String
        ' The engine's log, in the working directory; tests match its lines exactly, e.g. "Texture
        ' Texture loaded from textures\masterchief.dds: 8x8".
        Return File.ReadAllText("debug.txt")
    End Function

    ''' <summary>What the Import Texture handlers set once a file is chosen.</summary>
    Private Shared Function ImportTexture(ByVal file As String) As Action
        ' The dialog is skipped by setting the two values directly, so a test needs no one to pick
        ' a file; their effect shows from the next step on.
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
        ' Every pixel differs, so a swapped row, column or colour channel shows in a pixel
        ' comparison: red is x*100 and green y*200, e.g. (2,1) is ARGB 255,200,200,50.
        Using image As New Bitmap(3, 2)
            For x = 0 To 2
                For y = 0 To 1
                    image.SetPixel(x, y, Color.FromArgb(255, x * 100, y * 200, 50))
                Next
            Next
            image.Save(name, format)
        End Using
        ' The full path is returned because the log prints the path as it was passed, and the
        ' tests match on it.
        Return Path.GetFullPath(name)
    End Function

    ''' <summary>What the Load Model handler sets once a file is chosen.</summary>
    Private Shared Function LoadModelFrom(ByVal file As String) As Action
        Return Sub()
                   ModelPath = file
                   LoadModel = True
               End Sub
    End Function

    Private Shared Function Chunk(ByVal id As UShort, ByVal ParamArray parts()() As Byte) As Byte()
        Dim body = parts.SelectMany(Function(part) part).ToArray()
        ' The size field counts the 6-byte header as well, so an empty body gives 6, the least
        ' that ReadChunks accepts. BitConverter writes in machine byte order, little-endian on
        ' x86, which is the order BinaryReader reads.
        Return BitConverter.GetBytes(id).Concat(BitConverter.GetBytes(body.Length + 6)).Concat(body).ToArray()
    End Function

    ''' <summary>A .3ds object of one triangle, whose face counts from its own first vertex.</summary>
    Private Shared Function Triangle(ByVal name As String) As Byte()
        Dim points = New Single() {0, 0, 0, 1, 0, 0, 0, 1, 0}.SelectMany(Function(value) BitConverter.GetBytes(value)).ToArray()
        ' The name ends in a zero byte, the byte ReadChunks skips up to. The face chunk holds a
        ' count of 1, indices 0, 1, 2 and zero edge flags, each a little-endian UInt16.
        Return Chunk(&H4000, Text.Encoding.ASCII.GetBytes(name & vbNullChar), Chunk(&H4100,
                     Chunk(&H4110, BitConverter.GetBytes(3US), points),
                     Chunk(&H4120, New Byte() {1, 0, 0, 0, 1, 0, 2, 0, 0, 0})))
    End Function

    ''' <summary>
    ''' Sends real input through the X server with xdotool, as a person would. With no window
    ''' manager, keys go to the window under the pointer.
    ''' </summary>
    Private Shared Function Input(ByVal xdotool As String) As Action
        ' WaitForExit makes the step return only after xdotool has sent the event; the loop reads
        ' it on a later pass.
        Return Sub() Process.Start("xdotool", xdotool).WaitForExit()
    End Function

    Private Shared Function Pixels(ByVal file As String) As Integer()
        Using stream As New FileStream(file, FileMode.Open), image As New Bitmap(stream)
            ' Pixels are read row by row as ARGB integers, so the comparisons do not depend on the
            ' file format.
            Return (From y In Enumerable.Range(0, image.Height) From x In Enumerable.Range(0, image.Width) Select image.GetPixel(x, y).ToArgb()).ToArray()
        End Using
    End Function

    <Fact>
    Public Sub StartLoadsTheDefaultTextureAndModelAndShowsTheFrameRate()
        Dim form = RunProgram(Sub()
                              End Sub)
        Assert.Contains("Texture Texture loaded from textures\masterchief.dds: 8x8", DebugLog())
        Assert.Contains("Mesh loaded from models\masterchief.3ds: 4 vertices, 2 faces", DebugLog())
        ' The default texture is the one kept under the name "Texture", and it must cover group 0.
        Assert.Equal(Globals.GetTex("Texture"), Mesh.GetTexture(0))
        ' GetFPS counts the frames ended in the last second, so at least one pass must have
        ' rendered.
        Assert.InRange(CInt(form.lblfps.Text), 1, 61)
        Assert.Equal("Render mode: Solid", form.lblrendertype.Text)
    End Sub

    <Fact>
    Public Sub AboutOpensTheAboutWindow()
        Dim about As frmAbout = Nothing
        RunProgram(Sub() Main.AboutToolStripMenuItem.PerformClick(), Sub() about = Global.Construct_Skinning_Utility.My.Forms.frmAbout)
        ' It is still open after the main loop ends, and the OK click below must dispose of it.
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
        ' Group 1 gets the texture too, whether through a setting for every group or one for that
        ' group alone.
        Assert.Equal(Globals.GetTex("Texture"), Mesh.GetTexture(1))
    End Sub

    <Fact>
    Public Sub SaveAsWritesTheTextureInTheFormatOfItsExtension()
        Dim png = MakeImage("save.png", Imaging.ImageFormat.Png)
        Dim tif = Path.GetFullPath("save.tif")
        ' A file left by an earlier run could pass the test, because SaveTexture logs a failure
        ' and does not throw.
        File.Delete(tif)
        RunProgram(ImportTexture(png), SaveAs(tif))
        Assert.Equal(Pixels(png), Pixels(tif))
        Using stream As New FileStream(tif, FileMode.Open), saved = Image.FromStream(stream)
            ' The TIFF format is checked as well as the pixels, so the encoder must have followed
            ' the extension.
            Assert.Equal(Imaging.ImageFormat.Tiff, saved.RawFormat)
        End Using
    End Sub

    <Fact>
    Public Sub TextureSavedAsDdsLoadsAgainWithItsPixels()
        Dim png = MakeImage("dds.png", Imaging.ImageFormat.Png)
        Dim dds = Path.GetFullPath("saved.dds"), again = Path.GetFullPath("again.png")
        ' The second import replaces the texture under the same name, so the last save writes what
        ' ReadDds got back from WriteDds; equal pixels check both directions.
        RunProgram(ImportTexture(png), SaveAs(dds), ImportTexture(dds), SaveAs(again))
        Assert.Equal(Pixels(png), Pixels(again))
    End Sub

    <Fact>
    Public Sub LoadModelReplacesTheGeometryKeepsTheTextureAndResetsThePose()
        Dim model = Path.GetFullPath("two.3ds")
        File.WriteAllBytes(model, Chunk(&H4D4D, Chunk(&H3D3D, Triangle("one"), Triangle("two"))))
        RunProgram(LoadModelFrom(model))
        Assert.Equal(6, Mesh.Vertices.Count)
        ' The second object's face is 0, 1, 2 in its own vertices. ReadChunks adds that object's
        ' first vertex, 3, giving 3, 4, 5.
        Assert.Equal({3, 4, 5}, Mesh.Faces(1))
        Assert.Equal(Globals.GetTex("Texture"), Mesh.GetTexture(0))
        Assert.Equal(New TV_3DVECTOR(0, 0, 15), Mesh.Position)
    End Sub

    <Fact>
    Public Sub LoadModelOfAFileThatIsNotA3dsKeepsTheMesh()
        ' A DDS does not start with 4D4D, so Load3DSMesh throws, logs the failure and keeps the
        ' default model's 4 vertices.
        RunProgram(LoadModelFrom(Path.GetFullPath("textures/masterchief.dds")))
        Assert.Equal(4, Mesh.Vertices.Count)
        Assert.Contains("masterchief.dds failed: not a 3DS file", DebugLog())
    End Sub

    <Fact>
    Public Sub WireframeTogglesTheRenderModeAndTheLabel()
        Dim seen As New List(Of String)
        ' Each state is read in its own step, a tick after its click.
        RunProgram(Sub() Main.WireframeToolStripMenuItem.PerformClick(), Sub() seen.Add(Scene.RenderMode.ToString() & ", " & Main.lblrendertype.Text),
                   Sub() Main.WireframeToolStripMenuItem.PerformClick(), Sub() seen.Add(Scene.RenderMode.ToString() & ", " & Main.lblrendertype.Text))
        Assert.Equal({"TV_WIREFRAME, Render mode: Wireframe", "TV_SOLID, Render mode: Solid"}, seen)
    End Sub

    <Fact>
    Public Sub SphereMappingFollowsTheCheckMark()
        Dim seen As New List(Of Boolean)
        RunProgram(Sub() Main.SphereMappingToolStripMenuItem.PerformClick(), Sub() seen.Add(Mesh.SphereMapping),
                   Sub() Main.SphereMappingToolStripMenuItem.PerformClick(), Sub() seen.Add(Mesh.SphereMapping))
        Assert.Equal({True, False}, seen)
    End Sub

    <Fact>
    Public Sub WithControlsOffTheModelHoldsItsPose()
        Dim turns As New List(Of Single), settings As New List(Of Boolean)
        Dim look = Sub()
                       turns.Add(Mesh.Rotation.y)
                       settings.Add(Global.Construct_Skinning_Utility.My.Settings.EnableControls)
                       settings.Add(Main.EnableControlsToolStripMenuItem.Checked)
                   End Sub
        ' The program starts with controls off as saved, then they are switched on and off again.
        Global.Construct_Skinning_Utility.My.Settings.EnableControls = False
        ' look runs at steps 1, 3, 5 and 6, so it adds two settings each time: off before the
        ' first click, on after it, off after the second.
        RunProgram(look, Sub() Main.EnableControlsToolStripMenuItem.PerformClick(), look,
                   Sub() Main.EnableControlsToolStripMenuItem.PerformClick(), look, look)
        ' Turns the setting back on for the tests that follow.
        Global.Construct_Skinning_Utility.My.Settings.EnableControls = True
        Assert.Equal({False, False, True, True, False, False, False, False}, settings)
        ' The model turns about y between the first two looks, while controls are on.
        Assert.True(turns(1) > turns(0))
        ' With controls off again, the rotation holds between the last two looks.
        Assert.Equal(turns(2), turns(3))
    End Sub

    <Fact>
    Public Sub KeysAndMouseMoveTheModelThatSpinsWithTheRightButtonUp()
        Dim poses As New List(Of TV_3DVECTOR), turns As New List(Of TV_3DVECTOR)
        Dim look = Sub()
                       poses.Add(Mesh.Position)
                       turns.Add(Mesh.Rotation)
                   End Sub
        ' X button 4 is one wheel notch up, 3 is the right button and 2 the middle one.
        RunProgram(Sub() Cursor.Position = Main.PointToScreen(New Point(300, 300)), look,
                   Input("key Up"), look, Input("key KP_Add"), look, Input("click 4"), look,
                   Input("mousedown 3"), Input("mousemove_relative 0 30"), look, Input("mouseup 3"),
                   Input("mousedown 2"), Input("mousemove_relative 30 0"), look, Input("mouseup 2"))
        Assert.True(poses(1).y > poses(0).y)
        Assert.True(turns(1).y > turns(0).y)
        Assert.True(poses(2).z < poses(1).z)
        ' One notch, a turn of 120, moves z back by 2.4, compared to 3 decimal places.
        Assert.Equal(poses(2).z - 2.4, poses(3).z, 3)
        ' Moving the pointer down 30 px with the right button held lowers the x rotation.
        Assert.True(turns(4).x < turns(3).x)
        ' Moving the pointer right 30 px with the middle button held moves the model along x.
        Assert.True(poses(5).x > poses(4).x)
    End Sub
End Class
