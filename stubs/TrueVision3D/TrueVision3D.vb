' Stand-in for the TrueVision3D engine, a Windows DirectX engine that can't be had here. It draws
' nothing: it keeps the state that a renderer would draw (render mode, the mesh, its pose and
' textures), takes the other drawing settings without keeping them, and does the file work
' (textures, 3DS meshes, the debug log), the frame timing and the input for real. It holds only
' what the program calls.
Namespace TrueVision3D

    Public Enum CONST_TV_ANGLE
        TV_ANGLE_RAD
    End Enum

    Public Enum CONST_TV_WATERMARKPLACE
        TV_WATERMARK_RIGHT
    End Enum

    Public Enum CONST_TV_SHADEMODE
        TV_GOURAUD
    End Enum

    Public Enum CONST_TV_TEXTUREFILTER
        TV_FILTER_ANISOTROPIC
    End Enum

    Public Enum CONST_TV_RENDERMODE
        TV_SOLID
        TV_WIREFRAME
    End Enum

    ''' <summary>Each key's value is its Windows Forms key code, as TVInputEngine receives it.</summary>
    Public Enum CONST_TV_KEY
        TV_KEY_LEFT = Keys.Left
        TV_KEY_UP = Keys.Up
        TV_KEY_RIGHT = Keys.Right
        TV_KEY_DOWN = Keys.Down
        TV_KEY_ADD = Keys.Add
        TV_KEY_SUBTRACT = Keys.Subtract
    End Enum

    Public Structure TV_3DVECTOR
        Public x, y, z As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Me.x = x : Me.y = y : Me.z = z
        End Sub
    End Structure

    ''' <summary>What the engine's parts share: the debug log and the textures kept by name.</summary>
    Friend Module Engine
        Friend DebugFile As String
        Friend DebugMode As Boolean
        Friend ReadOnly Textures As New List(Of Bitmap)
        Friend ReadOnly TextureNames As New Dictionary(Of String, Integer)

        Friend Sub Log(ByVal text As String)
            If DebugMode AndAlso DebugFile <> "" Then File.AppendAllText(DebugFile, Date.Now.ToString("HH:mm:ss ") & text & Environment.NewLine)
        End Sub
    End Module

    Public Class TVEngine
        Public Console As Boolean
        Private Window As Integer
        Private VSync As Boolean
        Private ReadOnly Clock As Stopwatch = Stopwatch.StartNew()
        Private ReadOnly Frames As New Queue(Of Double)
        Private LastFrame, Elapsed As Double

        Public Sub Init3DWindowedMode(ByVal handle As Integer)
            Window = handle
        End Sub

        Public Sub SetAngleSystem(ByVal system As CONST_TV_ANGLE)
        End Sub

        ''' <summary>Each run starts the log anew.</summary>
        Public Sub SetDebugFile(ByVal file As String)
            DebugFile = file
            IO.File.Delete(file)
        End Sub

        Public Sub SetDebugMode(ByVal enable As Boolean)
            DebugMode = enable
            Log("Engine started in windowed mode on window " & Window)
        End Sub

        Public Sub SetVSync(ByVal enable As Boolean)
            VSync = enable
        End Sub

        Public Sub EnableShaders(ByVal enable As Boolean)
        End Sub

        Public Sub EnableAntialising(ByVal enable As Boolean)
        End Sub

        Public Sub SetWatermarkParameters(ByVal place As CONST_TV_WATERMARKPLACE, ByVal alpha As Single)
        End Sub

        ''' <summary>Starts a frame; there is nothing to clear, as nothing is drawn.</summary>
        Public Sub Clear()
        End Sub

        ''' <summary>Ends a frame: with VSync on, waits out the rest of a 1/60 s frame first.</summary>
        Public Sub RenderToScreen()
            If VSync Then
                Dim rest = LastFrame + 1000 / 60 - Clock.Elapsed.TotalMilliseconds
                If rest > 0 Then Threading.Thread.Sleep(CInt(rest))
            End If
            Dim now = Clock.Elapsed.TotalMilliseconds
            Elapsed = now - LastFrame
            LastFrame = now
            Frames.Enqueue(now)
        End Sub

        ''' <summary>Milliseconds between the last two frames.</summary>
        Public Function TimeElapsed() As Single
            Return Elapsed
        End Function

        ''' <summary>Frames ended within the last second.</summary>
        Public Function GetFPS() As Integer
            While Frames.Count > 0 AndAlso Frames.Peek() <= Clock.Elapsed.TotalMilliseconds - 1000
                Frames.Dequeue()
            End While
            Return Frames.Count
        End Function
    End Class

    Public Class TVCamera
        Private ReadOnly Position As TV_3DVECTOR

        Public Function GetPosition() As TV_3DVECTOR
            Return Position
        End Function
    End Class

    Public Class TVScene
        Public RenderMode As CONST_TV_RENDERMODE
        Private ReadOnly Camera As New TVCamera

        Public Sub SetSpecularLightning(ByVal enable As Boolean)
        End Sub

        Public Sub SetSceneBackGround(ByVal red As Single, ByVal green As Single, ByVal blue As Single)
        End Sub

        Public Sub SetShadeMode(ByVal mode As CONST_TV_SHADEMODE)
        End Sub

        Public Sub SetTextureFilter(ByVal filter As CONST_TV_TEXTUREFILTER)
        End Sub

        Public Sub CreateCubicEnvironmentMap(ByVal size As Integer)
        End Sub

        Public Sub SetRenderMode(ByVal mode As CONST_TV_RENDERMODE)
            RenderMode = mode
        End Sub

        Public Function CreateMeshBuilder() As TVMesh
            Return New TVMesh
        End Function

        Public Function GetCamera() As TVCamera
            Return Camera
        End Function

        ''' <summary>Nothing is drawn.</summary>
        Public Sub RenderAllMeshes()
        End Sub
    End Class

    Public Class TVLightEngine
        Private LightCount As Integer

        ''' <summary>Returns the new light's index; nothing is lit, as nothing is drawn.</summary>
        Public Function CreateQuickPointLight(ByVal position As TV_3DVECTOR, ByVal red As Single, ByVal green As Single, ByVal blue As Single, ByVal range As Single) As Integer
            LightCount += 1
            Return LightCount - 1
        End Function
    End Class

    Public Class TVGlobals
        ''' <summary>The index of the texture kept under the name, or -1 when there is none.</summary>
        Public Function GetTex(ByVal name As String) As Integer
            Return If(TextureNames.ContainsKey(name), TextureNames(name), -1)
        End Function
    End Class

    Public Class TVTextureFactory

        ''' <summary>
        ''' Reads a DDS, BMP, JPG or TIF image and keeps it under the name, replacing what the name
        ''' held. Returns its index, or -1 when the file can't be read; the name then keeps its image.
        ''' </summary>
        Public Function LoadTexture(ByVal file As String, ByVal name As String) As Integer
            Try
                Dim image As Bitmap
                Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                    If Path.GetExtension(file).ToLower() = ".dds" Then
                        image = ReadDds(stream)
                    Else
                        Using source = System.Drawing.Image.FromStream(stream)
                            image = New Bitmap(source)
                        End Using
                    End If
                End Using
                If TextureNames.ContainsKey(name) Then
                    Textures(TextureNames(name)) = image
                Else
                    TextureNames(name) = Textures.Count
                    Textures.Add(image)
                End If
                Log("Texture " & name & " loaded from " & file & ": " & image.Width & "x" & image.Height)
                Return TextureNames(name)
            Catch ex As Exception
                Log("Loading texture " & name & " from " & file & " failed: " & ex.Message)
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Writes the texture in the format that the file's extension names. The program passes
        ''' False as the last argument, whose meaning it does not set out; it is not used.
        ''' </summary>
        Public Sub SaveTexture(ByVal file As String, ByVal texture As Integer, ByVal flag As Boolean)
            Try
                Dim image = Textures(texture)
                Dim format As ImageFormat = Nothing
                Select Case Path.GetExtension(file).ToLower()
                    Case ".dds" : WriteDds(image, file)
                    Case ".bmp" : format = ImageFormat.Bmp
                    Case ".jpg", ".jpeg" : format = ImageFormat.Jpeg
                    Case ".png" : format = ImageFormat.Png
                    Case ".tif", ".tiff" : format = ImageFormat.Tiff
                    Case Else : Throw New NotSupportedException("no image format has the extension of " & file)
                End Select
                If format IsNot Nothing Then
                    Using stream As New FileStream(file, FileMode.Create)
                        image.Save(stream, format)
                    End Using
                End If
                Log("Texture " & texture & " saved to " & file)
            Catch ex As Exception
                Log("Saving texture " & texture & " to " & file & " failed: " & ex.Message)
            End Try
        End Sub

        Private Shared Function ReadDds(ByVal stream As Stream) As Bitmap
            Using dds = Pfim.Pfim.FromStream(stream)
                Dim format As PixelFormat
                Select Case dds.Format
                    Case Pfim.ImageFormat.Rgba32 : format = PixelFormat.Format32bppArgb
                    Case Pfim.ImageFormat.Rgb24 : format = PixelFormat.Format24bppRgb
                    Case Else : Throw New NotSupportedException("DDS pixel format " & dds.Format.ToString() & " is not read")
                End Select
                Dim image As New Bitmap(dds.Width, dds.Height, format)
                Dim bits = image.LockBits(New Rectangle(0, 0, dds.Width, dds.Height), ImageLockMode.WriteOnly, format)
                For row = 0 To dds.Height - 1
                    Marshal.Copy(dds.Data, row * dds.Stride, IntPtr.Add(bits.Scan0, row * bits.Stride), Math.Min(dds.Stride, bits.Stride))
                Next
                image.UnlockBits(bits)
                Return image
            End Using
        End Function

        ''' <summary>Writes an uncompressed DDS of 32-bit BGRA pixels, one level, no mipmaps.</summary>
        Private Shared Sub WriteDds(ByVal image As Bitmap, ByVal file As String)
            Dim header(31) As Integer
            header(0) = &H20534444 ' "DDS "
            header(1) = 124 ' header size
            header(2) = &H100F ' caps, height, width, pitch and pixel format are set
            header(3) = image.Height
            header(4) = image.Width
            header(5) = image.Width * 4 ' pitch
            header(19) = 32 ' pixel format size
            header(20) = &H41 ' RGB with alpha
            header(22) = 32 ' bits a pixel
            header(23) = &HFF0000 ' red mask
            header(24) = &HFF00 ' green mask
            header(25) = &HFF ' blue mask
            header(26) = &HFF000000 ' alpha mask
            header(27) = &H1000 ' texture
            Using copy As New Bitmap(image), writer As New BinaryWriter(New FileStream(file, FileMode.Create))
                For Each value In header
                    writer.Write(value)
                Next
                Dim bits = copy.LockBits(New Rectangle(Point.Empty, copy.Size), ImageLockMode.ReadOnly, PixelFormat.Format32bppArgb)
                Dim pixels(copy.Width * copy.Height * 4 - 1) As Byte
                Marshal.Copy(bits.Scan0, pixels, 0, pixels.Length)
                copy.UnlockBits(bits)
                writer.Write(pixels)
            End Using
        End Sub
    End Class

    Public Class TVMesh
        Public Vertices As New List(Of TV_3DVECTOR)
        Public Faces As New List(Of Integer())
        Public Position, Rotation As TV_3DVECTOR
        Public SphereMapping As Boolean
        Private AllGroupsTexture As Integer = -1
        Private ReadOnly GroupTextures As New Dictionary(Of Integer, Integer)

        ''' <summary>
        ''' Replaces the vertices and faces with those of every object in a .3ds file. A file that
        ''' can't be read goes to the debug log and leaves the mesh as it was.
        ''' </summary>
        Public Sub Load3DSMesh(ByVal file As String)
            Try
                Dim points As New List(Of TV_3DVECTOR), triangles As New List(Of Integer())
                Using reader As New BinaryReader(New FileStream(file, FileMode.Open, FileAccess.Read))
                    If reader.ReadUInt16() <> &H4D4D Then Throw New InvalidDataException("not a 3DS file")
                    ReadChunks(reader, reader.ReadUInt32(), points, triangles)
                End Using
                Vertices = points
                Faces = triangles
                Log("Mesh loaded from " & file & ": " & points.Count & " vertices, " & triangles.Count & " faces")
            Catch ex As Exception
                Log("Loading mesh " & file & " failed: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Walks the chunks up to the end offset, going into those that lead to the vertex and face
        ''' lists (editor, object, triangle mesh) and passing over all others. Face indices count
        ''' from the first vertex of their own object.
        ''' </summary>
        Private Shared Sub ReadChunks(ByVal reader As BinaryReader, ByVal ending As Long, ByVal points As List(Of TV_3DVECTOR), ByVal triangles As List(Of Integer()))
            Dim first = points.Count
            While reader.BaseStream.Position < ending
                Dim start = reader.BaseStream.Position
                Dim id = reader.ReadUInt16(), size = reader.ReadUInt32()
                If size < 6 OrElse start + size > ending Then Throw New InvalidDataException("chunk " & Hex(id) & " overruns its parent")
                Select Case id
                    Case &H3D3D, &H4100
                        ReadChunks(reader, start + size, points, triangles)
                    Case &H4000
                        Do While reader.ReadByte() <> 0 ' the object's name
                        Loop
                        ReadChunks(reader, start + size, points, triangles)
                    Case &H4110
                        For i = 1 To reader.ReadUInt16()
                            points.Add(New TV_3DVECTOR(reader.ReadSingle(), reader.ReadSingle(), reader.ReadSingle()))
                        Next
                    Case &H4120
                        For i = 1 To reader.ReadUInt16()
                            triangles.Add({first + reader.ReadUInt16(), first + reader.ReadUInt16(), first + reader.ReadUInt16()})
                            reader.ReadUInt16() ' edge flags
                        Next
                End Select
                reader.BaseStream.Position = start + size
            End While
        End Sub

        ''' <summary>Puts the texture on that group, or without a group on all of them.</summary>
        Public Sub SetTexture(ByVal texture As Integer, Optional ByVal group As Integer = -1)
            If group < 0 Then
                AllGroupsTexture = texture
                GroupTextures.Clear()
            Else
                GroupTextures(group) = texture
            End If
        End Sub

        Public Function GetTexture(ByVal group As Integer) As Integer
            Return If(GroupTextures.ContainsKey(group), GroupTextures(group), AllGroupsTexture)
        End Function

        Public Sub SetPosition(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Position = New TV_3DVECTOR(x, y, z)
        End Sub

        Public Sub SetRotation(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Rotation = New TV_3DVECTOR(x, y, z)
        End Sub

        Public Sub EnableSphereMapping(ByVal enable As Boolean)
            SphereMapping = enable
        End Sub
    End Class

    ''' <summary>
    ''' Reads the program's keyboard and mouse through Windows Forms: it watches the thread's key
    ''' and wheel messages, and asks Control for the pointer and the buttons.
    ''' </summary>
    Public Class TVInputEngine
        Implements IMessageFilter
        Private ReadOnly KeysDown As New HashSet(Of Integer), KeysHit As New HashSet(Of Integer)
        Private WheelTurn As Integer
        Private LastMouse As Point = Control.MousePosition

        Public Sub New()
            Application.AddMessageFilter(Me)
        End Sub

        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Select Case m.Msg
                Case &H100 ' key down
                    KeysDown.Add(m.WParam.ToInt32())
                    KeysHit.Add(m.WParam.ToInt32())
                    ' Mono's Application.DoEvents, which the render loop pumps messages with, skips the
                    ' shortcut keys (Ctrl+W and the like); they are handed to the control's own check here.
                    Dim target = Control.FromChildHandle(m.HWnd)
                    If target IsNot Nothing AndAlso target.PreProcessMessage(m) Then Return True
                Case &H101 ' key up
                    KeysDown.Remove(m.WParam.ToInt32())
                Case &H20A ' wheel: the high word of the low 32 bits is the signed turn, 120 a notch
                    WheelTurn += CInt((m.WParam.ToInt64() << 32) >> 48)
            End Select
            Return False
        End Function

        ''' <summary>True while the key is down; a key pressed and let go since the last call counts once.</summary>
        Public Function IsKeyPressed(ByVal key As CONST_TV_KEY) As Boolean
            Return KeysHit.Remove(key) Or KeysDown.Contains(key)
        End Function

        ''' <summary>The pointer's movement since the last call, each button non-zero while held, and the wheel's turn since the last call.</summary>
        Public Sub GetMouseState(ByRef x As Integer, ByRef y As Integer, ByRef right As Short, ByRef middle As Short, ByRef left As Short, ByRef wheel As Integer)
            Dim now = Control.MousePosition
            x = now.X - LastMouse.X
            y = now.Y - LastMouse.Y
            LastMouse = now
            right = If((Control.MouseButtons And MouseButtons.Right) <> 0, 1S, 0S)
            middle = If((Control.MouseButtons And MouseButtons.Middle) <> 0, 1S, 0S)
            left = If((Control.MouseButtons And MouseButtons.Left) <> 0, 1S, 0S)
            wheel = WheelTurn
            WheelTurn = 0
        End Sub
    End Class
End Namespace
