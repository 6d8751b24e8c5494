' Stand-in for the viewport part (devDept.Eyeshot) of the commercial 3-D control library the
' program draws with. A renderer is not rebuilt: ViewportLayout is a plain UserControl that keeps
' its state (entities, labels, camera, toolbar, settings), paints its background, its toolbar
' buttons and the overlay (DrawOverlay) with GDI+, and raises the ordinary WinForms events. It
' draws no 3-D scene: in its place each visible entity's box is filled in grey, on screen and in
' captures (so screenshot areas and crops find the model). Picking finds nothing.
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Imports devDept.Graphics

Namespace devDept.Eyeshot

    Public Enum actionType
        None
        SelectByPick
        SelectByBox
        SelectVisibleByPick
        SelectVisibleByBox
        SelectByPolygon
        SelectVisibleByPolygon
        SelectByBoxEnclosed
        SelectByPolygonEnclosed
        SelectVisibleByPickDynamic
    End Enum

    Public Enum selectionFilterType
        Entity
        Vertex
        Line
        TriangleOnly
        WholeAssembly
    End Enum

    Public Enum orientationType
        UpAxisZ
        Zup = UpAxisZ
        UpAxisY
        MouseCentered
        MouseCenteredAndCameraTarget
    End Enum

    Public Enum viewType
        Top
        Front
        Right
        Trimetric
    End Enum

    Public Enum displayType
        Wireframe
        Shaded
        Rendered
    End Enum

    Public Enum rotationCenterType
        ViewportCenter
        CursorLocation
        Point
        CapturePoint
    End Enum

    Public Enum rotationType
        Trackball
    End Enum

    Public Enum mouseButtonsZPR
        None
        Left
        Middle
        Right
    End Enum

    Public Enum modifierKeys
        None
        Shift
        Ctrl
    End Enum

    Public Enum zoomStyleType
        AtCursorLocation
    End Enum

    Public Enum coordinateSystemPositionType
        TopRight
        BottomLeft
    End Enum

    Public Enum originSymbolStyleType
        Ball
    End Enum

    Public Enum waitCursorType
        No
    End Enum

    Public Enum backfaceColorMethodType
        Cull
        SingleColor
    End Enum

    Public Enum edgeColorMethodType
        SingleColor
    End Enum

    Public Class RenderParams
        Public RenderContext As New RenderContextBase
    End Class

    Public Class DrawParams
        Inherits RenderParams
        Public ShaderParams As New ShaderParams
    End Class

    Public Class ShaderParams
        Public Texture1D As Boolean
    End Class

    Public Class TraversalParams
        Public Transformation As Transformation
    End Class

    Public Class FrustumParams
    End Class

    Public Class CompileParams
    End Class

    Public Class GfxDrawForSelectionParams
    End Class

    Public Class OffsetOnCameraAxesParams
        Public Transformation As New Transformation
        Public m1 As Double
        Public m2 As Double
        Public MinQ As Double
        Public MaxQ As Double
    End Class

    Public Class MouseButton
        ''' <summary>
        ''' This constructor keeps none of its arguments, and neither do those of ZoomSettings,
        ''' PanSettings, NavigationSettings, BorderSettings, Grid and OriginSymbol. These settings
        ''' therefore have no effect here, while the library applies them to mouse handling, the
        ''' border, the grid and the origin symbol.
        ''' </summary>
        Public Sub New(button As mouseButtonsZPR, keys As modifierKeys)
        End Sub
    End Class

    Public Class RotateSettings
        Public RotationCenter As rotationCenterType

        Public Sub New(button As MouseButton, stepAngle As Double, enabled As Boolean, rotationFactor As Double, mode As rotationType, center As rotationCenterType, point As Point3D, showCenter As Boolean)
            ' Of all its arguments, only the rotation centre is kept; the button, the step, the
            ' mode and the point are dropped.
            RotationCenter = center
        End Sub
    End Class

    Public Class ZoomSettings
        Public Sub New(button As MouseButton, stepFactor As Integer, enabled As Boolean, style As zoomStyleType, invert As Boolean, factor As Double, color As Color, fitType As Camera.perspectiveFitType, alone As Boolean, margin As Integer, dynamic As Boolean)
        End Sub
    End Class

    Public Class PanSettings
        Public Sub New(button As MouseButton, stepFactor As Integer, enabled As Boolean)
        End Sub
    End Class

    Public Class NavigationSettings
        Public Sub New(mode As Camera.navigationType, button As MouseButton, min As Point3D, max As Point3D, speed As Double, angle As Double, rotation As Double)
        End Sub
    End Class

    Public Class BorderSettings
        Public Sub New(color As Color, thickness As Integer, visible As Boolean)
        End Sub
    End Class

    Public Class Grid
        Public Sub New(min As Point3D, max As Point3D, stepValue As Double, plane As Plane, majorColor As Color, colorX As Color, colorY As Color, autoSize As Boolean, autoStep As Boolean, alwaysBehind As Boolean, fill As Boolean, minCount As Integer, maxCount As Integer, majorStep As Integer, minorColor As Color, fillColor As Color, snap As Boolean, planeColor As Color)
        End Sub
    End Class

    Public Class Legend
    End Class

    Public Class Camera
        Public Enum perspectiveFitType
            Accurate
        End Enum

        Public Enum navigationType
            Examine
        End Enum

        Public Target As Point3D
        Public Distance As Double
        Public Rotation As Quaternion
        Public ProjectionMode As projectionType
        Public FocalLength As Double
        Public Anaglyph3D As Boolean

        Public Sub New()
            Me.New(New Point3D, 100, New Quaternion, projectionType.Perspective, 50, 1, False, 0.001)
        End Sub

        Public Sub New(target As Point3D, distance As Double, rotation As Quaternion, projection As projectionType, fieldOfView As Double, zoomFactor As Double, stereo As Boolean, eyeSeparation As Double)
            ' zoomFactor, stereo and eyeSeparation are dropped here, and fieldOfView is stored in
            ' FocalLength.
            Me.Target = target
            Me.Distance = distance
            Me.Rotation = rotation
            ProjectionMode = projection
            FocalLength = fieldOfView
        End Sub

        Friend Sub CopyTo(c As Camera)
            c.Target = New Point3D(Target.X, Target.Y, Target.Z)
            c.Distance = Distance
            c.Rotation = New Quaternion(Rotation.X, Rotation.Y, Rotation.Z, Rotation.W)
            c.ProjectionMode = ProjectionMode
            c.FocalLength = FocalLength
        End Sub

        ''' <summary>
        ''' UpdateLocation and UpdateMatrices do nothing here, because no view or projection
        ''' matrices exist to update.
        ''' </summary>
        Public Sub UpdateLocation()
        End Sub

        Public Sub UpdateMatrices()
        End Sub

        ''' <summary>
        ''' This does nothing, so minQ and maxQ come back exactly as they were passed in.
        ''' </summary>
        Public Shared Sub ComputeOffsetOnCameraAxes(p As Point3D, m1 As Double, m2 As Double, ByRef minQ As Double, ByRef maxQ As Double)
        End Sub
    End Class

    Public Class ToolBarButton
        Public Enum styleType
            PushButton
            ToggleButton
            Separator
        End Enum

        Public Event Click As EventHandler
        Friend Image As Bitmap
        Friend Name As String
        Public ToolTipText As String
        Friend Style As styleType
        Public Visible As Boolean
        Public Enabled As Boolean = True
        Public Pushed As Boolean

        Public Sub New(image As Bitmap, name As String, toolTip As String, style As styleType, visible As Boolean)
            Me.Image = image
            Me.Name = name
            ToolTipText = toolTip
            Me.Style = style
            Me.Visible = visible
        End Sub

        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            Me.New(Nothing, toolTip, toolTip, style, visible)
            Me.Enabled = enabled
        End Sub

        ''' <summary>What a click on the button does: a toggle button flips Pushed, then Click is raised.</summary>
        Public Sub PerformClick()
            If Style = styleType.ToggleButton Then Pushed = Not Pushed
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class HomeToolBarButton
        Inherits ToolBarButton
        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            MyBase.New(toolTip, style, visible, enabled)
        End Sub
    End Class

    Public Class MagnifyingGlassToolBarButton
        Inherits ToolBarButton
        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            MyBase.New(toolTip, style, visible, enabled)
        End Sub
    End Class

    Public Class ZoomWindowToolBarButton
        Inherits ToolBarButton
        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            MyBase.New(toolTip, style, visible, enabled)
        End Sub
    End Class

    Public Class ZoomToolBarButton
        Inherits ToolBarButton
        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            MyBase.New(toolTip, style, visible, enabled)
        End Sub
    End Class

    Public Class PanToolBarButton
        Inherits ToolBarButton
        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            MyBase.New(toolTip, style, visible, enabled)
        End Sub
    End Class

    Public Class RotateToolBarButton
        Inherits ToolBarButton
        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            MyBase.New(toolTip, style, visible, enabled)
        End Sub
    End Class

    Public Class ZoomFitToolBarButton
        Inherits ToolBarButton
        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            MyBase.New(toolTip, style, visible, enabled)
        End Sub
    End Class

    Public Class CancelToolBarButton
        Inherits ToolBarButton
        Public Sub New(toolTip As String, style As styleType, visible As Boolean, enabled As Boolean)
            MyBase.New(toolTip, style, visible, enabled)
        End Sub
    End Class

    Public Class ToolBarButtonList
        Inherits List(Of ToolBarButton)

        Public Sub New(owner As ToolBar, buttons As ToolBarButton())
            MyBase.New(buttons)
        End Sub
    End Class

    Public Class ToolBar
        Public Enum positionType
            HorizontalTopCenter
        End Enum

        Friend Const ButtonSize As Integer = 32
        Public Buttons As ToolBarButtonList
        Public Visible As Boolean

        Public Sub New(position As positionType, visible As Boolean, buttons As ToolBarButton())
            Me.Visible = visible
            Me.Buttons = New ToolBarButtonList(Me, buttons)
        End Sub

        ''' <summary>The buttons in a row, centred at the top of the viewport.</summary>
        Public Function GetBounds(vp As Viewport) As Rectangle
            Dim n As Integer = Buttons.Where(Function(b) b.Visible).Count
            Return New Rectangle((vp.Size.Width - n * ButtonSize) \ 2, 4, n * ButtonSize, ButtonSize)
        End Function
    End Class

    Public Class CoordinateSystemIcon
        Public Visible As Boolean
        Public Lighting As Boolean
        Public Size As Integer
        Public LabelFont As Font
        Public LabelColor As Color
        Public LabelAxisX As String
        Public LabelAxisY As String
        Public LabelAxisZ As String

        Public Sub New(arrowColor As Color, colorX As Color, colorY As Color, colorZ As Color, label As String, labelX As String, labelY As String, labelZ As String, visible As Boolean, position As coordinateSystemPositionType, size As Integer, lighting As Boolean)
            ' position is ignored, so GetBounds always puts the icon in the bottom-left corner,
            ' even when TopRight is asked for. Its colours, its label and lighting are dropped as
            ' well.
            Me.Visible = visible
            Me.Size = size
            LabelAxisX = labelX
            LabelAxisY = labelY
            LabelAxisZ = labelZ
        End Sub

        ''' <summary>The icon's square in the bottom-left corner.</summary>
        Public Function GetBounds(vp As Viewport) As Rectangle
            Dim s As Integer = 2 * Size
            Return New Rectangle(0, vp.Size.Height - s, s, s)
        End Function
    End Class

    Public Class OriginSymbol
        Public LabelFont As Font

        Public Sub New(size As Integer, style As originSymbolStyleType, color As Color, colorX As Color, colorY As Color, colorZ As Color, label As String, labelX As String, labelY As String, labelZ As String, visible As Boolean, font As Font, lighting As Boolean)
        End Sub
    End Class

    Public Class ViewCubeIcon
        Public Visible As Boolean
        Public Lighting As Boolean
        Public Size As Integer
        Public Font As Font
        Public InitialRotation As Quaternion

        Public Sub New(position As coordinateSystemPositionType, visible As Boolean, highlightColor As Color, showRing As Boolean, front As String, back As String, left As String, right As String, top As String, bottom As String,
                       colorFront As Color, colorBack As Color, colorLeft As Color, colorRight As Color, colorTop As Color, colorBottom As Color,
                       south As Char, north As Char, west As Char, east As Char, showFaces As Boolean, ringColor As Color, labelColor As Color, size As Integer, lighting As Boolean, showRoll As Boolean,
                       imageFront As Image, imageBack As Image, imageLeft As Image, imageRight As Image, imageTop As Image, imageBottom As Image, rightHanded As Boolean)
            ' position is ignored, so GetBounds always puts the cube in the top-right corner. The
            ' face texts, colours, images, ring and compass letters are dropped.
            Me.Visible = visible
            Me.Size = size
            Me.Lighting = lighting
        End Sub

        ''' <summary>The cube's square in the top-right corner.</summary>
        Public Function GetBounds(vp As Viewport) As Rectangle
            Return New Rectangle(vp.Size.Width - Size, 0, Size, Size)
        End Function
    End Class

    Public Class Viewport
        Public Class SavedViewsManager
            Public Sub New(capacity As Integer)
            End Sub
        End Class

        Friend Owner As ViewportLayout
        Public Background As BackgroundSettings
        Public Camera As Camera
        Public ToolBar As ToolBar
        Public CoordinateSystemIcon As CoordinateSystemIcon
        Public OriginSymbol As OriginSymbol
        Public ViewCubeIcon As ViewCubeIcon
        Public Legends As Legend()

        Public Sub New(location As System.Drawing.Point, size As Size, background As BackgroundSettings, camera As Camera, toolBars As ToolBar(), display As displayType, a As Boolean, b As Boolean, c As Boolean, d As Boolean,
                       grids As Grid(), e As Boolean, rotate As RotateSettings, zoom As ZoomSettings, pan As PanSettings, navigation As NavigationSettings, savedViews As SavedViewsManager, view As viewType)
            ' Only the background, the camera and the first toolbar are kept, so toolBars needs at
            ' least one element. The display mode, grids, rotate, zoom, pan and navigation
            ' settings, saved views and start view are dropped, and so are the location and size,
            ' because Size comes from the owner's client area.
            Me.Background = background
            Me.Camera = camera
            ToolBar = toolBars(0)
        End Sub

        Friend ReadOnly Property Size As Size
            Get
                Return If(Owner Is Nothing, New Size(0, 0), Owner.ClientSize)
            End Get
        End Property

        Public Sub ZoomFit(Optional fitSelected As Boolean = False, Optional fitType As Camera.perspectiveFitType = Camera.perspectiveFitType.Accurate)
            ' fitSelected and fitType are ignored, so the owner always fits all visible entities.
            ' When the viewport has no owner yet, nothing happens.
            Owner?.ZoomFit()
        End Sub

        Public Function RenderToBitmap(size As Size, scale As Double, a As Boolean, b As Boolean, c As Boolean) As Bitmap
            ' scale and the three flags are ignored, and the owner's whole client area is captured
            ' and drawn at the asked size.
            Return Owner.Capture(Owner.ClientRectangle, size)
        End Function

        ''' <summary>The area counts its Y from the bottom of the viewport.</summary>
        Public Function RenderToBitmap(area As RectangleF, size As Size, scale As Double, a As Boolean, b As Boolean, c As Boolean) As Bitmap
            Return Owner.Capture(New RectangleF(area.X, Owner.ClientSize.Height - area.Y - area.Height, area.Width, area.Height), size)
        End Function
    End Class

    Public Class ProgressBar
        Public Enum styleType
            Circular
        End Enum

        Public Value As Integer
        Public Visible As Boolean = True
        Public Text As String
        Public TextColor As Color
        Public Color As Color

        Public Sub New()
            Me.New(styleType.Circular, 0, "", Color.Black, Color.Transparent, Color.Green, 1, True, Nothing, False, 0.1, True)
        End Sub

        Public Sub New(style As styleType, value As Integer, text As String, textColor As Color, backColor As Color, color As Color, a As Double, b As Boolean, cancel As ToolBarButton, c As Boolean, d As Double, e As Boolean)
            Me.Value = value
            Me.Text = text
            Me.TextColor = textColor
            Me.Color = color
        End Sub

        ''' <summary>A bar across the middle of the viewport, filled to Value percent.</summary>
        Public Sub Draw(data As ViewportLayout.DrawSceneParams)
            Dim g As System.Drawing.Graphics = data.Graphics
            Dim r As New Rectangle(data.Size.Width \ 4, data.Size.Height \ 2 + 40, data.Size.Width \ 2, 12)
            g.DrawRectangle(Pens.Gray, r)
            Using b As New SolidBrush(Color)
                g.FillRectangle(b, r.X + 1, r.Y + 1, CInt((r.Width - 1) * Math.Max(0, Math.Min(100, Value)) / 100), r.Height - 1)
            End Using
        End Sub
    End Class

    Public Class DisplayModeSettings
        Public ShowEdges As Boolean = True
        Public EdgeThickness As Single = 1
        Public EdgeColor As Color = Color.Black
        Public EdgeColorMethod As edgeColorMethodType
        Public ShowInternalWires As Boolean
        Public ShadowMode As shadowType
        Public RealisticShadowQuality As realisticShadowQualityType
    End Class

    Public Class DisplayModeSettingsShaded
        Inherits DisplayModeSettings
    End Class

    Public Class DisplayModeSettingsRendered
        Inherits DisplayModeSettingsShaded
    End Class

    Public Class BackfaceSettings
        Public ColorMethod As backfaceColorMethodType
        Public Color As Color
    End Class

    Public Class Light
        Public Color As Color
    End Class

    Public Class ButtonStyleSettings
        Public Size As Integer = 32
    End Class

    Public Class EntityList
        Inherits List(Of Entity)
        Public MaxCandidates As Integer

        Public Overloads Sub Add(e As Entity, color As Color)
            e.Color = color
            e.ColorMethod = colorMethodType.byEntity
            Add(e)
        End Sub

        Public Overloads Sub Add(e As Entity, layerName As String, color As Color)
            e.LayerName = layerName
            Add(e, color)
        End Sub

        Public Overloads Sub AddRange(entities As IEnumerable(Of Entity), color As Color)
            For Each e As Entity In entities
                Add(e, color)
            Next
        End Sub

        Public Sub ClearSelection()
            For Each e As Entity In Me
                e.Selected = False
            Next
        End Sub

        ''' <summary>
        ''' Regen and ProcessSemiTransparent do nothing here, because nothing is compiled or sorted
        ''' for drawing.
        ''' </summary>
        Public Sub Regen()
        End Sub

        Public Sub UpdateBoundingBox()
            For Each e As Entity In Me
                e.UpdateBoundingBox(Nothing)
            Next
        End Sub

        Public Sub ProcessSemiTransparent()
        End Sub
    End Class

    Public Class LabelList
        Inherits List(Of Label)

        Public Sub ClearSelection()
            For Each l As Label In Me
                l.Selected = False
            Next
        End Sub
    End Class

    Public Class Layer
    End Class

    Public Class LayerList
        Inherits List(Of Layer)
    End Class

    Public Class ViewportLayout
        Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        ''' <summary>What DrawOverlay draws on: the control's Graphics and size.</summary>
        Public Class DrawSceneParams
            Friend Graphics As System.Drawing.Graphics
            Friend Size As Size
        End Class

        Public ReadOnly Viewports As New List(Of Viewport)
        Public ReadOnly Entities As New EntityList
        Public ReadOnly Labels As New LabelList
        Public ReadOnly Layers As New LayerList
        Public ReadOnly renderContext As New RenderContextBase
        Public ProgressBar As ProgressBar
        Public SelectionFilterMode As selectionFilterType
        Public ActionMode As actionType
        Public OrientationMode As orientationType
        Public DisplayMode As displayType = displayType.Rendered
        Public ViewportBorder As BorderSettings
        Public WaitCursorMode As waitCursorType
        Public FastZPR As Boolean
        Public AccurateTransparency As Boolean
        Public ShowLabels As Boolean = True
        Public ShowVertices As Boolean
        Public AntiAliasing As Boolean
        Public AskForAntiAliasing As Boolean
        Public AntiAliasingSamples As antialiasingSamplesNumberType
        Public ReadOnly Rendered As New DisplayModeSettingsRendered
        Public ReadOnly Shaded As New DisplayModeSettingsShaded
        Public ReadOnly Backface As New BackfaceSettings
        Public ReadOnly Light1 As New Light, Light2 As New Light, Light3 As New Light, Light4 As New Light
        Public ReadOnly ButtonStyle As New ButtonStyleSettings
        Private CurrentData As DrawSceneParams

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
        End Sub

        Public ReadOnly Property IsAntiAliasingAvailable As Boolean
            Get
                ' This is always False here, whatever the graphics hardware offers.
                Return False
            End Get
        End Property

        Public ReadOnly Property RendererName As String
            Get
                ' RendererName, RendererVendor, RendererVersion and OpenglExtensions return fixed
                ' text here, not what the graphics driver reports.
                Return "synoBex 3-D stand-in (no OpenGL)"
            End Get
        End Property

        Public ReadOnly Property RendererVendor As String
            Get
                Return "stand-in"
            End Get
        End Property

        Public ReadOnly Property RendererVersion As String
            Get
                Return "0.0"
            End Get
        End Property

        Public ReadOnly Property OpenglExtensions As String
            Get
                Return ""
            End Get
        End Property

        Private ReadOnly Property Main As Viewport
            Get
                Dim vp As Viewport = Viewports(0)
                vp.Owner = Me
                Return vp
            End Get
        End Property

        Public ReadOnly Property Camera As Camera
            Get
                Return Main.Camera
            End Get
        End Property

        Public ReadOnly Property ToolBar As ToolBar
            Get
                Return Main.ToolBar
            End Get
        End Property

        Public ReadOnly Property CoordinateSystemIcon As CoordinateSystemIcon
            Get
                Return Main.CoordinateSystemIcon
            End Get
        End Property

        Public ReadOnly Property ViewCubeIcon As ViewCubeIcon
            Get
                Return Main.ViewCubeIcon
            End Get
        End Property

        Public ReadOnly Property Rotate As RotateSettings = New RotateSettings(Nothing, 10, True, 1, rotationType.Trackball, rotationCenterType.CursorLocation, New Point3D, False)

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Public Sub CompileUserInterfaceElements()
            Invalidate()
        End Sub

        Public Sub Clear()
            Entities.Clear()
            Labels.Clear()
        End Sub

        ''' <summary>Runs a reader at once (the library would run it in the background).</summary>
        Public Sub DoWork(reader As Translators.ReadSTL)
            reader.DoWork()
        End Sub

        ''' <summary>Turns the camera to the view: Top looks down the Z axis, Trimetric is the designer's start view.</summary>
        Public Sub SetView(view As viewType, Optional zoomFit As Boolean = False, Optional animate As Boolean = False)
            ' Only Top and Trimetric turn the camera; Front and Right leave it as it was, and
            ' animate is ignored. The library turns the camera to each listed view.
            If view = viewType.Top Then Camera.Rotation = New Quaternion(0, 0, 0, 1)
            If view = viewType.Trimetric Then Camera.Rotation = New Quaternion(0.08682408883346517, 0.15038373318043533, 0.492403876506104, 0.8528685319524434)
            If zoomFit Then Me.ZoomFit()
        End Sub

        ''' <summary>Aims the camera at the centre of the visible entities' box, at a distance that holds it.</summary>
        Public Sub ZoomFit()
            Dim bmin As Point3D = Point3D.MaxValue, bmax As Point3D = Point3D.MinValue
            For Each e As Entity In Entities
                If Not e.Visible Then Continue For
                e.UpdateBoundingBox(Nothing)
                If e.BoxMin Is Nothing OrElse e.BoxMin.X > e.BoxMax.X Then Continue For
                bmin = New Point3D(Math.Min(bmin.X, e.BoxMin.X), Math.Min(bmin.Y, e.BoxMin.Y), Math.Min(bmin.Z, e.BoxMin.Z))
                bmax = New Point3D(Math.Max(bmax.X, e.BoxMax.X), Math.Max(bmax.Y, e.BoxMax.Y), Math.Max(bmax.Z, e.BoxMax.Z))
            Next
            If bmin.X > bmax.X Then Exit Sub
            Camera.Target = New Point3D((bmin.X + bmax.X) / 2, (bmin.Y + bmax.Y) / 2, (bmin.Z + bmax.Z) / 2)
            Camera.Distance = Math.Max(bmin.DistanceTo(bmax), 1)
            Invalidate()
        End Sub

        Public Sub ZoomOut(percent As Integer)
            Camera.Distance *= 1 + percent / 100.0
        End Sub

        ''' <summary>
        ''' This does nothing, because no near or far clipping planes exist.
        ''' </summary>
        Public Sub AdjustNearAndFarPlanes()
        End Sub

        Public Sub RotateCamera(axis As Vector3D, angle As Double, animate As Boolean)
            ' animate is ignored, and the turn is applied at once.
            Dim h As Double = angle * Math.PI / 360
            Dim a As New Vector3D(axis.X, axis.Y, axis.Z)
            a.Normalize()
            Dim q As Quaternion = Camera.Rotation
            Dim r As New Quaternion(a.X * Math.Sin(h), a.Y * Math.Sin(h), a.Z * Math.Sin(h), Math.Cos(h))
            Camera.Rotation = New Quaternion(r.W * q.X + r.X * q.W + r.Y * q.Z - r.Z * q.Y,
                                             r.W * q.Y - r.X * q.Z + r.Y * q.W + r.Z * q.X,
                                             r.W * q.Z + r.X * q.Y - r.Y * q.X + r.Z * q.W,
                                             r.W * q.W - r.X * q.X - r.Y * q.Y - r.Z * q.Z)
        End Sub

        Public Sub SaveView(ByRef camera As Camera)
            camera = New Camera
            Me.Camera.CopyTo(camera)
        End Sub

        Public Sub RestoreView(camera As Camera)
            camera.CopyTo(Me.Camera)
            Invalidate()
        End Sub

        ''' <summary>Picking belongs to the renderer: the stand-in finds nothing.</summary>
        Public Function GetEntityUnderMouseCursor(location As System.Drawing.Point, firstOnly As Boolean) As Integer
            Return -1
        End Function

        Public Function GetLabelUnderMouseCursor(location As System.Drawing.Point, firstOnly As Boolean) As Integer
            Return -1
        End Function

        ''' <summary>Orthographic mapping: the camera target at the centre, Distance world units across the height, Y up from the bottom.</summary>
        Public Function WorldToScreen(x As Double, y As Double, z As Double) As Point3D
            ' Z and Camera.Rotation take no part in this mapping, so turning the camera does not
            ' move the result, while the library projects through the full camera. For example,
            ' with a height of 600 and a Distance of 100, k is 6, so a point 10 units right of the
            ' target lands 60 pixels right of centre.
            Dim k As Double = ClientSize.Height / Math.Max(Camera.Distance, 1.0E-9)
            Return New Point3D(ClientSize.Width / 2 + (x - Camera.Target.X) * k, ClientSize.Height / 2 + (y - Camera.Target.Y) * k, 0)
        End Function

        Public Function WorldToScreen(p As Point3D) As Point3D
            Return WorldToScreen(p.X, p.Y, p.Z)
        End Function

        ''' <summary>The inverse of WorldToScreen onto the plane (XY keeps Z = 0; ZX maps screen Y to Z).</summary>
        Public Function ScreenToPlane(location As System.Drawing.Point, plane As Plane, ByRef result As Point3D) As Boolean
            ' Camera rotation is ignored here. Any plane whose normal is not mostly along Z is
            ' handled as if it faced Y, with screen Y mapped to Z at the plane's Y, and the
            ' function always returns True.
            Dim k As Double = ClientSize.Height / Math.Max(Camera.Distance, 1.0E-9)
            Dim u As Double = Camera.Target.X + (location.X - ClientSize.Width / 2) / k
            Dim v As Double = (ClientSize.Height / 2 - location.Y) / k
            If Math.Abs(plane.AxisZ.Z) > 0.5 Then
                result = New Point3D(u, Camera.Target.Y + v, plane.Origin.Z)
            Else
                result = New Point3D(u, plane.Origin.Y, Camera.Target.Z + v)
            End If
            Return True
        End Function

        ''' <summary>
        ''' What the stand-in shows instead of a rendered scene: the background, the box of each
        ''' visible entity in the orthographic mapping of WorldToScreen, and the coordinate-system
        ''' icon's axes.
        ''' </summary>
        Private Sub PaintScene(g As System.Drawing.Graphics)
            Dim bg As BackgroundSettings = Main.Background
            Using br As New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, Math.Max(ClientSize.Width, 1), Math.Max(ClientSize.Height, 1)), bg.TopColor, bg.BottomColor, 90.0F)
                g.FillRectangle(br, 0, 0, ClientSize.Width, ClientSize.Height)
            End Using
            For Each e As Entity In Entities
                If Not e.Visible Then Continue For
                e.UpdateBoundingBox(Nothing)
                If e.BoxMin Is Nothing OrElse e.BoxMin.X > e.BoxMax.X OrElse Math.Abs(e.BoxMax.X - e.BoxMin.X) > 1.0E+30 Then Continue For
                Dim p1 As Point3D = WorldToScreen(e.BoxMin), p2 As Point3D = WorldToScreen(e.BoxMax)
                Dim r As New RectangleF(CSng(Math.Min(p1.X, p2.X)), CSng(ClientSize.Height - Math.Max(p1.Y, p2.Y)), CSng(Math.Abs(p2.X - p1.X)), CSng(Math.Abs(p2.Y - p1.Y)))
                g.FillRectangle(Brushes.Gray, r)
                g.DrawRectangle(Pens.DimGray, r.X, r.Y, r.Width, r.Height)
            Next
            If CoordinateSystemIcon.Visible Then
                Dim r As Rectangle = CoordinateSystemIcon.GetBounds(Main)
                Dim c As New System.Drawing.Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
                g.DrawLine(Pens.Red, c.X, c.Y, c.X + r.Width \ 3, c.Y)
                g.DrawLine(Pens.Green, c.X, c.Y, c.X + r.Width \ 5, c.Y - r.Height \ 5)
                g.DrawLine(Pens.Blue, c.X, c.Y, c.X, c.Y - r.Height \ 3)
            End If
        End Sub

        ''' <summary>The scene of PaintScene cut to an area of the viewport (pixels from the top) and scaled to the asked size.</summary>
        Friend Function Capture(area As RectangleF, size As Size) As Bitmap
            Dim bmp As New Bitmap(Math.Max(size.Width, 1), Math.Max(size.Height, 1))
            Using full As New Bitmap(Math.Max(ClientSize.Width, 1), Math.Max(ClientSize.Height, 1))
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(full)
                    PaintScene(g)
                End Using
                Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                    g.DrawImage(full, New Rectangle(0, 0, bmp.Width, bmp.Height), area, GraphicsUnit.Pixel)
                End Using
            End Using
            Return bmp
        End Function

        Public Function RenderToBitmap(scale As Double, a As Boolean, b As Boolean) As Bitmap
            ' a and b are ignored, and only scale affects the result.
            Return Capture(ClientRectangle, New Size(CInt(ClientSize.Width * scale), CInt(ClientSize.Height * scale)))
        End Function

        Public Function RenderToBitmap(area As Rectangle, scale As Double, a As Boolean, b As Boolean) As Bitmap
            Return Capture(area, New Size(CInt(area.Width * scale), CInt(area.Height * scale)))
        End Function

        Public Sub CopyToClipboardRaster(size As Size, a As Boolean, b As Boolean)
            ' a and b are ignored; the whole client area is scaled to size and put on the
            ' clipboard.
            Clipboard.SetImage(Capture(ClientRectangle, size))
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            PaintScene(e.Graphics)
            If ToolBar.Visible Then
                Dim r As Rectangle = ToolBar.GetBounds(Main)
                Dim x As Integer = r.X
                For Each b As ToolBarButton In ToolBar.Buttons
                    If Not b.Visible Then Continue For
                    Dim cell As New Rectangle(x, r.Y, ToolBar.ButtonSize, ToolBar.ButtonSize)
                    If b.Image IsNot Nothing Then e.Graphics.DrawImage(b.Image, cell)
                    e.Graphics.DrawRectangle(If(b.Pushed, Pens.DarkOrange, Pens.Gray), cell)
                    x += ToolBar.ButtonSize
                Next
            End If
            CurrentData = New DrawSceneParams With {.Graphics = e.Graphics, .Size = ClientSize}
            DrawOverlay(CurrentData)
            MyBase.OnPaint(e)
        End Sub

        ''' <summary>A click on a toolbar button is the button's click.</summary>
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            If ToolBar.Visible AndAlso ToolBar.GetBounds(Main).Contains(e.Location) Then
                Dim i As Integer = (e.X - ToolBar.GetBounds(Main).X) \ ToolBar.ButtonSize
                Dim b As ToolBarButton = ToolBar.Buttons.Where(Function(t) t.Visible)(i)
                If b.Enabled Then b.PerformClick()
                Invalidate()
            End If
            MyBase.OnMouseClick(e)
        End Sub

        Protected Overridable Sub DrawOverlay(data As DrawSceneParams)
        End Sub

        ''' <summary>Draws text anchored at (x, y) with y counted up from the bottom, as the overlay does.</summary>
        Public Sub DrawText(x As Integer, y As Integer, text As String, font As Font, textColor As Color, backColor As Color, alignment As ContentAlignment)
            ' Before the first paint, this draws nothing.
            If CurrentData Is Nothing Then Exit Sub
            Dim g As System.Drawing.Graphics = CurrentData.Graphics
            Dim s As SizeF = g.MeasureString(text, font)
            ' Only the vertical part of the alignment is used. The text is always centred on x;
            ' the middle alignments centre it on y, and all the others put its bottom at y.
            Dim left As Single = x - s.Width / 2, top As Single = ClientSize.Height - y - s.Height
            Select Case alignment
                Case ContentAlignment.MiddleCenter, ContentAlignment.MiddleLeft, ContentAlignment.MiddleRight
                    top = ClientSize.Height - y - s.Height / 2
            End Select
            Using b As New SolidBrush(backColor)
                g.FillRectangle(b, left, top, s.Width, s.Height)
            End Using
            Using b As New SolidBrush(textColor)
                g.DrawString(text, font, b, left, top)
            End Using
        End Sub

        Public Sub DrawText(x As Integer, y As Integer, text As String, font As Font, textColor As Color, alignment As ContentAlignment)
            DrawText(x, y, text, font, textColor, Color.Transparent, alignment)
        End Sub
    End Class

End Namespace
