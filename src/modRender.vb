' Sets up a TrueVision3D engine on the window of the control passed to Render, loads a textured
' 3DS model lit by a point light, then runs a blocking loop that reads keyboard and mouse to move
' and spin the mesh and draws each frame. Render must run first, because it creates every engine
' object the loop uses. The form drives the loop through the public flags below: the loop reads
' them each pass, and it resets LoadModel, TextureLoaded and SaveTexture to False every pass.
' Main_Loop returns only when DoLoop is False, and it ends the whole process once frmMain is
' hidden.
Imports TrueVision3D

Module modRender

    Public TV As TVEngine
    Public Scene As TVScene
    Dim InputEngine As TVInputEngine
    Public Mesh As TVMesh
    Public Globals As TVGlobals
    Public TexFac As TVTextureFactory

    ''' <summary>
    ''' These hold the mesh rotation in radians, set by SetAngleSystem in Render, and they carry
    ''' over from one pass of the loop to the next.
    ''' </summary>
    Private sngAngleX As Single
    Private sngAngleY As Single
    Private sngAngleZ As Single

    Private sngPositionX As Single
    Private sngPositionY As Single
    Private sngPositionZ As Single

    ''' <summary>
    ''' Declared without a type, so it is an Object. The loop runs until it compares equal to False.
    ''' </summary>
    Public DoLoop = True

    ''' <summary>
    ''' The loop loads NewTexture only while TextureLoaded is True, and it writes to SaveTexLoc only
    ''' while SaveTexture is True.
    ''' </summary>
    Public NewTexture As String
    Public TextureLoaded As Boolean
    Public SaveTexture As Boolean
    Public SaveTexLoc As String

    Public ControlsEnabled As Boolean

    Public AntiAliasing As Boolean

    Public LoadModel As Boolean
    Public ModelPath As String
    ''' <summary>
    ''' Only "Wireframe" and "Solid" change the mode. Any other value keeps whatever mode was last
    ''' set.
    ''' </summary>
    Public RenderMode As String

    Public Light As TVLightEngine

    Public SphereMapping As Boolean

    ''' <summary>
    ''' pb is late-bound and must expose Handle. This call does not return until the render loop
    ''' ends.
    ''' </summary>
    Public Sub Render(ByVal pb)

        TV = New TVEngine
        Scene = New TVScene
        Mesh = New TVMesh
        Globals = New TVGlobals
        TexFac = New TVTextureFactory
        InputEngine = New TVInputEngine
        Light = New TVLightEngine

        TV.Init3DWindowedMode(pb.Handle.ToInt32)
        TV.SetAngleSystem(CONST_TV_ANGLE.TV_ANGLE_RAD)

        TV.Console = True
        TV.SetDebugFile("debug.txt")
        TV.SetDebugMode(True)

        TV.SetVSync(True)
        TV.EnableShaders(True)
        TV.SetWatermarkParameters(CONST_TV_WATERMARKPLACE.TV_WATERMARK_RIGHT, 0.0)

        ' The texture is registered under the name "Texture". Later loads reuse that name, so
        ' Globals.GetTex("Texture") returns the newest one.
        TexFac.LoadTexture("textures\masterchief.dds", "Texture")

        Scene.SetSpecularLightning(True)

        Scene.SetSceneBackGround(0, 0, 1)

        Scene.SetShadeMode(CONST_TV_SHADEMODE.TV_GOURAUD)
        Scene.SetTextureFilter(CONST_TV_TEXTUREFILTER.TV_FILTER_ANISOTROPIC)
        Scene.CreateCubicEnvironmentMap(512)

        ' The scene builds the mesh that gets rendered, and it replaces the TVMesh created above.
        Mesh = Scene.CreateMeshBuilder()
        Mesh.Load3DSMesh("models\masterchief.3ds")
        Mesh.SetTexture(Globals.GetTex("Texture"))

        sngPositionX = 0

        sngPositionY = 0
        sngPositionZ = 70

        Mesh.SetPosition(sngPositionX, sngPositionY, sngPositionZ)

        sngAngleX = 0
        sngAngleY = 0
        sngAngleZ = 0

        Mesh.SetRotation(sngAngleX, sngAngleY, sngAngleZ)

        ' The light starts at the camera's current position, with white colour and a range of
        ' 1000.
        Light.CreateQuickPointLight(Scene.GetCamera.GetPosition, 1, 1, 1, 1000)

        ' Main Loop 
        Main_Loop()
        DoLoop = True

        Exit Sub

    End Sub

    Sub Main_Loop()

        Dim lngMouseX As Integer
        Dim lngMouseY As Integer
        Dim lngMouseZ As Integer

        Dim intMouseRightBut As Short
        Dim intMouseLeftBut As Short
        Dim intMouseMiddleBut As Short

        Dim lngOldPosition As Integer

        Do

            ' The loop holds the UI thread, so pumping messages here lets form events run and set
            ' the flags.
            Application.DoEvents()

            frmMain.lblfps.Text = TV.GetFPS

            If My.Settings.EnableControls = True Then

                'Press key Up to move up
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_UP) Then
                    ' Each step is scaled by frame time. A TimeElapsed of 16 moves the mesh 0.16
                    ' units.
                    sngPositionY = sngPositionY + (TV.TimeElapsed() / 100)
                End If

                'Press key Down to move down
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_DOWN) Then
                    sngPositionY = sngPositionY - (TV.TimeElapsed() / 100)
                End If

                'Press key Left to move left
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_LEFT) Then
                    sngPositionX = sngPositionX - (TV.TimeElapsed() / 100)
                End If

                'Press key Right to move right
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_RIGHT) Then
                    sngPositionX = sngPositionX + (TV.TimeElapsed() / 100)
                End If

                ' Subtract raises Z, which pushes the mesh away from its start. Add lowers Z.
                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_SUBTRACT) Then
                    sngPositionZ = sngPositionZ + (TV.TimeElapsed() / 100)
                End If

                If InputEngine.IsKeyPressed(CONST_TV_KEY.TV_KEY_ADD) Then
                    sngPositionZ = sngPositionZ - (TV.TimeElapsed() / 100)
                End If

                ' The wheel reading is the turn since the last pass, so it is compared against 0.
                lngOldPosition = 0

                ' The buttons come back in the order right, middle, left. The mouse X, Y and wheel
                ' values are deltas.
                InputEngine.GetMouseState(lngMouseX, lngMouseY, intMouseRightBut, intMouseMiddleBut, intMouseLeftBut, lngMouseZ)

                If intMouseRightBut <> 0 Then
                    ' Dragging with the right button rotates the mesh. A Y delta of 2 with
                    ' TimeElapsed 15 lowers the X angle by 10. Without the right button, the mesh
                    ' keeps spinning about Y.
                    If (lngMouseY <> 0) Then sngAngleX = sngAngleX - (lngMouseY * TV.TimeElapsed() / 3)
                    If (lngMouseX <> 0) Then sngAngleY = sngAngleY - (lngMouseX * TV.TimeElapsed() / 3)
                Else
                    sngAngleY = sngAngleY + TV.TimeElapsed() / 100
                End If

                'Use Middle Mouse Button to Move anywhere
                If intMouseMiddleBut <> 0 Then
                    If lngMouseX <> 0 Then sngPositionX = sngPositionX + (lngMouseX * TV.TimeElapsed() / 100)
                    If lngMouseY <> 0 Then sngPositionY = sngPositionY - (lngMouseY * TV.TimeElapsed() / 100)
                End If

                ' Both cases subtract the same amount, and a delta of 0 changes nothing. A wheel
                ' delta of 120 lowers Z by 2.4.
                Select Case lngMouseZ
                    Case Is > lngOldPosition
                        sngPositionZ = sngPositionZ - ((lngMouseZ - lngOldPosition) / 50)
                    Case Is < lngOldPosition
                        sngPositionZ = sngPositionZ - ((lngMouseZ - lngOldPosition) / 50)
                End Select

                'setting up position and rotation of each moving parts
                Mesh.SetPosition(sngPositionX, sngPositionY, sngPositionZ)

                Mesh.SetRotation(sngAngleX, sngAngleY, sngAngleZ)

            Else
                ' When controls are disabled, the mesh keeps its last position and rotation.
                ControlsEnabled = False
            End If

            ' The settings value is re-applied every frame, so a change takes effect on the next
            ' pass.
            If My.Settings.AntiAliasing = True Then
                TV.EnableAntialising(True)
            Else
                TV.EnableAntialising(False)
            End If

            ' A reload puts the mesh back at Z 15, not the 70 used at startup, and clears its
            ' rotation.
            If LoadModel = True Then

                'Redefines the mesh just in case the user forgot its mesh is equal to something else.
                Mesh.Load3DSMesh(ModelPath)

                Mesh.SetTexture(Globals.GetTex("Texture"))

                sngPositionX = 0

                sngPositionY = 0
                sngPositionZ = 15

                Mesh.SetPosition(sngPositionX, sngPositionY, sngPositionZ)

                sngAngleX = 0
                sngAngleY = 0
                sngAngleZ = 0

                Mesh.SetRotation(sngAngleX, sngAngleY, sngAngleZ)

                LoadModel = False
            Else
                LoadModel = False
            End If

            'clear to render
            TV.Clear()

            If SphereMapping = True Then
                Mesh.EnableSphereMapping(True)
            Else
                Mesh.EnableSphereMapping(False)
            End If

            Select Case RenderMode
                Case "Wireframe"
                    Scene.SetRenderMode(CONST_TV_RENDERMODE.TV_WIREFRAME)
                Case "Solid"
                    Scene.SetRenderMode(CONST_TV_RENDERMODE.TV_SOLID)
            End Select

            If TextureLoaded = True Then

                ' The new file replaces the "Texture" entry and is applied to texture layer 1.
                TexFac.LoadTexture(NewTexture, "Texture")

                Mesh.SetTexture(Globals.GetTex("Texture"), 1)

                TextureLoaded = False
            Else
                TextureLoaded = False
            End If

            If SaveTexture = True Then
                ' The texture saved is the one on layer 1.
                TexFac.SaveTexture(SaveTexLoc, Mesh.GetTexture(1), False)
                SaveTexture = False
            Else
                SaveTexture = False
            End If


            'render the scene
            Scene.RenderAllMeshes()

            'render to screen
            TV.RenderToScreen()

            ' End stops the process at once, so no code after the loop runs in that case.
            If frmMain.Visible = False Then
                End
            End If

        Loop Until DoLoop = False

    End Sub

    ''' <summary>
    ''' This drops four module references. It does not stop the render loop.
    ''' </summary>
    Public Sub Main_Quit()

        TV = Nothing
        Scene = Nothing
        InputEngine = Nothing
        Mesh = Nothing

    End Sub

End Module
