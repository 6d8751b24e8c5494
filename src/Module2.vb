' Draws cutting-force lines and points, two scale markers, cutting outlines, undeformed and
' deformed cutting paths, and a colored surface mesh in an Eyeshot viewport. Each class subclasses
' a library entity whose own geometry stays empty, and overrides Render to issue OpenGL calls
' against arrays and flags held as shared fields on Form1. To change the picture, the form fills
' or changes those fields and the viewport redraws. The line entities read client-side float
' arrays on every frame, while the mesh copies its data into two GPU buffers in Compile, which
' must run before its sub-data updates or Render draw anything. Bounding boxes come from the
' shared min/max fields and every frustum test answers True, so none of these entities is culled.
Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Control
Imports devDept.Serialization
Imports OpenGL

''' <summary>
''' Holds only the entity classes; each one reads its geometry, colors and mode flags from Form1 at
''' draw time rather than storing them.
''' </summary>
Module Module2

    'Cutting Forces
    Public Class SRFForces

        Inherits devDept.Eyeshot.Entities.LinearPath

        ''' <summary>
        ''' The base path gets an empty point array; nothing is drawn from the entity's own
        ''' vertices, only from Form1.plfsrf_VBOForces in Render.
        ''' </summary>
        Sub New()
            MyBase.New(New devDept.Geometry.Point3D() {})

        End Sub

        ''' <summary>
        ''' Draws three colored groups of force lines (black, blue, red) from one flat float array
        ''' of three floats per vertex, then up to three sets of force points. Group sizes depend on
        ''' plfsrf_AnzahlSchneiden and on the selected process, so the array the form builds must
        ''' follow the same layout or DrawArrays reads past the data.
        ''' </summary>
        Protected Overloads Overrides Sub Render(ByVal rrenderparams As devDept.Eyeshot.RenderParams)

            ' Fewer than six floats is less than one line of two vertices, and then nothing is
            ' drawn, not even the force points.
            If Form1.plfsrf_VBOForces.Length < 6 Then
                Exit Sub
            End If

            ' This is a client-side array, not a buffer object, so the managed array is read at
            ' each DrawArrays call below.
            gl.EnableClientState(gl.VERTEX_ARRAY)
            gl.VertexPointer(3, gl.FLOAT, 0, Form1.plfsrf_VBOForces)
            gl.LineWidth(2.0F)

            ' For Planfraesen each group holds N + 1 lines, N being plfsrf_AnzahlSchneiden, so (N
            ' + 1) * 2 vertices; group k starts at vertex k * (N + 1) * 2. With N = 3: black uses
            ' vertices 0-7, blue 8-15, red 16-23.
            If Form1.plfsrf_Verfahren = Form1.eplfsrfVerfahren.Planfraesen Then

                'Fc
                gl.ClearColor(0, 0, 0, 255)
                ' Only Color4ub sets the line color; ClearColor changes the background used by the
                ' next clear, not what is drawn here.
                gl.Color4ub(0, 0, 0, 255)

                ' With moments on the tool, the first line of the group is drawn stippled and the
                ' remaining N lines solid; otherwise all N + 1 lines are drawn solid in one call.
                If Form1.plfsrf_CuttingMomentsOnTool = True Then
                    ' Factor 1 with pattern &HFF gives 8 pixels on and 8 off along the line.
                    gl.LineStipple(1, &HFF)
                    gl.Enable(gl.LINE_STIPPLE)
                    gl.DrawArrays(gl.LINES, 0, 2)
                    ' Stippling is turned off straight after the one line so the solid lines and
                    ' later entities are not dashed.
                    gl.Disable(gl.LINE_STIPPLE)
                    ' Starts after the two stippled vertices and draws the remaining N lines; with
                    ' N = 3 that is vertices 2-7.
                    gl.DrawArrays(gl.LINES, 2, (Form1.plfsrf_AnzahlSchneiden + 0) * 2)
                Else
                    gl.DrawArrays(gl.LINES, 0, (Form1.plfsrf_AnzahlSchneiden + 1) * 2)
                End If

                'BLUE Fr
                gl.ClearColor(0, 0, 0, 255)
                gl.Color4ub(0, 60, 160, 255)

                If Form1.plfsrf_CuttingMomentsOnTool = True Then
                    gl.LineStipple(1, &HFF)
                    gl.Enable(gl.LINE_STIPPLE)
                    ' The blue group starts at (N + 1) * 2; with N = 3 the stippled line is
                    ' vertices 8-9 and the solid ones 10-15.
                    gl.DrawArrays(gl.LINES, 1 * (Form1.plfsrf_AnzahlSchneiden + 1) * 2, 2)
                    gl.Disable(gl.LINE_STIPPLE)
                    gl.DrawArrays(gl.LINES, 1 * (Form1.plfsrf_AnzahlSchneiden + 1) * 2 + 2, (Form1.plfsrf_AnzahlSchneiden + 0) * 2)
                Else
                    gl.DrawArrays(gl.LINES, 1 * (Form1.plfsrf_AnzahlSchneiden + 1) * 2, (Form1.plfsrf_AnzahlSchneiden + 1) * 2)
                End If

                'RED Fa
                gl.ClearColor(0, 0, 0, 255)
                gl.Color4ub(200, 0, 0, 255)

                If Form1.plfsrf_CuttingMomentsOnTool = True Then
                    gl.LineStipple(1, &HFF)
                    gl.Enable(gl.LINE_STIPPLE)
                    ' The red group starts at 2 * (N + 1) * 2, vertex 16 for N = 3.
                    gl.DrawArrays(gl.LINES, 2 * (Form1.plfsrf_AnzahlSchneiden + 1) * 2, 2)
                    gl.Disable(gl.LINE_STIPPLE)
                    gl.DrawArrays(gl.LINES, 2 * (Form1.plfsrf_AnzahlSchneiden + 1) * 2 + 2, (Form1.plfsrf_AnzahlSchneiden + 0) * 2)
                Else
                    gl.DrawArrays(gl.LINES, 2 * (Form1.plfsrf_AnzahlSchneiden + 1) * 2, (Form1.plfsrf_AnzahlSchneiden + 1) * 2)
                End If

            End If

            ' The turning processes use groups of N lines with no extra leading line, group k
            ' starting at k * N * 2. With N = 2: black 0-3, blue 4-7, red 8-11. Any other process
            ' value draws no force lines but still reaches the point section.
            If Form1.plfsrf_Verfahren = Form1.eplfsrfVerfahren.Plandrehen Or Form1.plfsrf_Verfahren = Form1.eplfsrfVerfahren.Aussendrehen Or Form1.plfsrf_Verfahren = Form1.eplfsrfVerfahren.Innendrehen Then

                'Fc
                gl.ClearColor(0, 0, 0, 255)
                gl.Color4ub(0, 0, 0, 255)
                gl.DrawArrays(gl.LINES, 0, (Form1.plfsrf_AnzahlSchneiden + 0) * 2)

                'BLUE Fr
                gl.ClearColor(0, 60, 160, 255)
                gl.Color4ub(0, 60, 160, 255)
                gl.DrawArrays(gl.LINES, 1 * (Form1.plfsrf_AnzahlSchneiden + 0) * 2, (Form1.plfsrf_AnzahlSchneiden + 0) * 2)

                'RED Fa
                gl.ClearColor(200, 0, 0, 255)
                gl.Color4ub(200, 0, 0, 255)
                gl.DrawArrays(gl.LINES, 2 * (Form1.plfsrf_AnzahlSchneiden + 0) * 2, (Form1.plfsrf_AnzahlSchneiden + 0) * 2)

            End If

            'Xs22
            If Form1.plfsrf_VBOForcePoints.Count >= 3 Then

                'show Force 1 points
                If Form1.plfsrf_VBOForcePoints_Ende1 - Form1.plfsrf_VBOForcePoints_Start1 > 0 And (Form1.plfsrf_VBOForcePoints_Ende1 - Form1.plfsrf_VBOForcePoints_Start1) Mod 3 = 0 Then

                    ' Reached only when the point list holds at least one triple and range 1
                    ' (Start1 up to Ende1, end exclusive) is non-empty and a whole number of
                    ' triples.
                    gl.PointSize(4.0!)
                    gl.ClearColor(0, 0, 0, 255)
                    gl.Color4ub(0, 0, 0, 255)

                    ' Immediate-mode points do not use the vertex array set above; each coordinate
                    ' triple is taken from the list directly.
                    gl.Begin(gl.POINTS) 'draw points

                    ' Visits Start, Start + 3, and so on up to Ende - 3, one point per xyz triple.
                    ' With Start1 = 0 and Ende1 = 9 this draws points from indices 0, 3 and 6. The
                    ' ranges index the list directly, so Ende must not exceed its Count.
                    For forcept_no As Integer = Form1.plfsrf_VBOForcePoints_Start1 To Form1.plfsrf_VBOForcePoints_Ende1 - 3 Step 3
                        gl.Vertex3f(Form1.plfsrf_VBOForcePoints(forcept_no), Form1.plfsrf_VBOForcePoints(forcept_no + 1), Form1.plfsrf_VBOForcePoints(forcept_no + 2))
                    Next

                    gl.End()

                End If

                'show Force 2 points
                If Form1.plfsrf_VBOForcePoints_Ende2 - Form1.plfsrf_VBOForcePoints_Start2 > 0 And (Form1.plfsrf_VBOForcePoints_Ende2 - Form1.plfsrf_VBOForcePoints_Start2) Mod 3 = 0 Then

                    ' Range 2 is drawn blue to match the blue force lines; the same non-empty and
                    ' multiple-of-three rules apply.
                    gl.PointSize(4.0!)
                    gl.ClearColor(0, 60, 160, 255)
                    gl.Color4ub(0, 60, 160, 255)

                    gl.Begin(gl.POINTS) 'draw points

                    For forcept_no As Integer = Form1.plfsrf_VBOForcePoints_Start2 To Form1.plfsrf_VBOForcePoints_Ende2 - 3 Step 3
                        gl.Vertex3f(Form1.plfsrf_VBOForcePoints(forcept_no), Form1.plfsrf_VBOForcePoints(forcept_no + 1), Form1.plfsrf_VBOForcePoints(forcept_no + 2))
                    Next

                    gl.End()

                End If

                'show Force 3 points
                If Form1.plfsrf_VBOForcePoints_Ende3 - Form1.plfsrf_VBOForcePoints_Start3 > 0 And (Form1.plfsrf_VBOForcePoints_Ende3 - Form1.plfsrf_VBOForcePoints_Start3) Mod 3 = 0 Then

                    ' Range 3 is drawn red to match the red force lines.
                    gl.PointSize(4.0!)
                    gl.ClearColor(200, 0, 0, 255) 'rot
                    gl.Color4ub(200, 0, 0, 255) 'rot

                    gl.Begin(gl.POINTS) 'draw points

                    For forcept_no As Integer = Form1.plfsrf_VBOForcePoints_Start3 To Form1.plfsrf_VBOForcePoints_Ende3 - 3 Step 3
                        gl.Vertex3f(Form1.plfsrf_VBOForcePoints(forcept_no), Form1.plfsrf_VBOForcePoints(forcept_no + 1), Form1.plfsrf_VBOForcePoints(forcept_no + 2))
                    Next

                    gl.End()

                End If

            End If

            ' Turns the vertex array off so later drawing does not read this managed array through
            ' a stale pointer.
            gl.DisableClientState(gl.VERTEX_ARRAY)

            ' Leaves the current color black so the next entity does not inherit blue or red.
            gl.Color4ub(0, 0, 0, 255)

        End Sub

        'Overrides for the required methods so that MyLine is never zoomed with "Zoom All" or "Zoom Window"
        Protected Overloads Overrides Function ComputeBoundingBox(ByVal tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean

            ' The box is the shared plfsrf_BoundingBox_min/max grown by 10 units on every side,
            ' independent of this entity's empty vertex list. Example: min (0,0,0) and max
            ' (100,50,20) give (-10,-10,-10) to (110,60,30).
            Dim boxMin_temp As New devDept.Geometry.Point3D

            boxMin_temp.X = Form1.plfsrf_BoundingBox_min.X - 10
            boxMin_temp.Y = Form1.plfsrf_BoundingBox_min.Y - 10
            boxMin_temp.Z = Form1.plfsrf_BoundingBox_min.Z - 10

            Dim boxMax_temp As New devDept.Geometry.Point3D

            boxMax_temp.X = Form1.plfsrf_BoundingBox_max.X + 10
            boxMax_temp.Y = Form1.plfsrf_BoundingBox_max.Y + 10
            boxMax_temp.Z = Form1.plfsrf_BoundingBox_max.Z + 10

            ' Under a non-identity traversal transform only the two corners are transformed, each
            ' copied through temp and written back.
            If Not (tTraversalParams.Transformation Is Nothing) AndAlso Not tTraversalParams.Transformation.IsIdentity Then

                Dim temp As New devDept.Geometry.Point3D

                temp.X = boxMin_temp.X
                temp.Y = boxMin_temp.Y
                temp.Z = boxMin_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMin_temp.X = temp.X
                boxMin_temp.Y = temp.Y
                boxMin_temp.Z = temp.Z

                temp.X = boxMax_temp.X
                temp.Y = boxMax_temp.Y
                temp.Z = boxMax_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMax_temp.X = temp.X
                boxMax_temp.Y = temp.Y
                boxMax_temp.Z = temp.Z

            End If

            ' Both ByRef outputs are set on every path and True reports a valid box to the caller.
            boxMin = boxMin_temp
            boxMax = boxMax_temp

            Return True

        End Function

        ''' <summary>
        ''' Nothing of its own to release; the drawn arrays are fields of Form1.
        ''' </summary>
        Public Overrides Sub Dispose()

            MyBase.Dispose()

        End Sub

        ''' <summary>
        ''' Returning True from all three frustum tests keeps the entity from being culled, since
        ''' its real extent is not in its own vertex list.
        ''' </summary>
        Protected Overloads Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overloads Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            Return True
        End Function

    End Class

    'Scale Box
    Public Class SRFScaleX

        Inherits devDept.Eyeshot.Entities.LinearPath

        Sub New()
            MyBase.New(New devDept.Geometry.Point3D() {})

        End Sub

        ''' <summary>
        ''' Draws the X scale as plain segments from plfsrf_VBOScale1, every two vertices one
        ''' segment, plus a marker at its first vertex.
        ''' </summary>
        Protected Overloads Overrides Sub Render(ByVal rrenderparams As devDept.Eyeshot.RenderParams)

            ' At least two vertices (six floats) are needed; with fewer, both the segments and the
            ' base point, which reads elements 0-2, are skipped.
            If Form1.plfsrf_VBOScale1.Length < 6 Then
                Exit Sub
            End If

            gl.EnableClientState(gl.VERTEX_ARRAY)
            gl.VertexPointer(3, gl.FLOAT, 0, Form1.plfsrf_VBOScale1)
            gl.LineWidth(1.0F)

            gl.ClearColor(0, 0, 0, 255)
            ' ID 1 identifies this scale in the shared drag and selection state: blue while
            ' dragged or selected, orange otherwise.
            If Form1.plfsrf_DragID = 1 Or Form1.plfsrf_SelectedEntityID = 1 Then
                gl.Color4ub(0, 60, 160, 255)
            Else
                gl.Color4ub(255, 153, 0, 255) 'Orange
            End If
            ' The vertex count is floats \ 3; 12 floats give 4 vertices, so 2 segments. A leftover
            ' odd vertex is ignored by GL_LINES.
            gl.DrawArrays(gl.LINES, 0, Form1.plfsrf_VBOScale1.Length \ 3)

            ' Turned off before the base point, which is drawn in immediate mode.
            gl.DisableClientState(gl.VERTEX_ARRAY)

            'Point at base
            If Form1.plfsrf_bAnimationControl = False Then
                ' The 10 px base marker appears only while plfsrf_bAnimationControl is False and
                ' takes the color chosen for the segments.
                gl.PointSize(10.0F)
                gl.Begin(gl.POINTS) 'draw points

                gl.Vertex3f(Form1.plfsrf_VBOScale1(0), Form1.plfsrf_VBOScale1(1), Form1.plfsrf_VBOScale1(2))

                gl.End()
            End If


            ' Resets the current color to black for the next entity.
            gl.Color4ub(0, 0, 0, 255)

        End Sub

        'Overrides for the required methods so that MyLine is never zoomed with "Zoom All" or "Zoom Window"
        Protected Overloads Overrides Function ComputeBoundingBox(ByVal tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean

            ' Same box as the force entity: shared min/max grown by 10 units per side, corners
            ' transformed when needed.
            Dim boxMin_temp As New devDept.Geometry.Point3D

            boxMin_temp.X = Form1.plfsrf_BoundingBox_min.X - 10
            boxMin_temp.Y = Form1.plfsrf_BoundingBox_min.Y - 10
            boxMin_temp.Z = Form1.plfsrf_BoundingBox_min.Z - 10

            Dim boxMax_temp As New devDept.Geometry.Point3D

            boxMax_temp.X = Form1.plfsrf_BoundingBox_max.X + 10
            boxMax_temp.Y = Form1.plfsrf_BoundingBox_max.Y + 10
            boxMax_temp.Z = Form1.plfsrf_BoundingBox_max.Z + 10

            If Not (tTraversalParams.Transformation Is Nothing) AndAlso Not tTraversalParams.Transformation.IsIdentity Then

                Dim temp As New devDept.Geometry.Point3D

                temp.X = boxMin_temp.X
                temp.Y = boxMin_temp.Y
                temp.Z = boxMin_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMin_temp.X = temp.X
                boxMin_temp.Y = temp.Y
                boxMin_temp.Z = temp.Z

                temp.X = boxMax_temp.X
                temp.Y = boxMax_temp.Y
                temp.Z = boxMax_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMax_temp.X = temp.X
                boxMax_temp.Y = temp.Y
                boxMax_temp.Z = temp.Z

            End If

            boxMin = boxMin_temp
            boxMax = boxMax_temp

            Return True

        End Function

        Public Overrides Sub Dispose()

            MyBase.Dispose()

        End Sub

        ''' <summary>
        ''' True from every frustum test so the scale is never culled.
        ''' </summary>
        Protected Overloads Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overloads Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            Return True
        End Function

    End Class

    ''' <summary>
    ''' Works like SRFScaleX but reads plfsrf_VBOScale2 and reacts to drag and selection ID 2.
    ''' </summary>
    Public Class SRFScaleY

        Inherits devDept.Eyeshot.Entities.LinearPath

        Sub New()
            MyBase.New(New devDept.Geometry.Point3D() {})

        End Sub

        Protected Overloads Overrides Sub Render(ByVal rrenderparams As devDept.Eyeshot.RenderParams)

            ' Needs at least six floats, as the base point reads elements 0-2.
            If Form1.plfsrf_VBOScale2.Length < 6 Then
                Exit Sub
            End If

            gl.EnableClientState(gl.VERTEX_ARRAY)
            gl.VertexPointer(3, gl.FLOAT, 0, Form1.plfsrf_VBOScale2)
            gl.LineWidth(1.0F)

            gl.ClearColor(0, 0, 0, 255)
            ' ID 2 marks this scale as dragged or selected, giving blue instead of orange.
            If Form1.plfsrf_DragID = 2 Or Form1.plfsrf_SelectedEntityID = 2 Then
                gl.Color4ub(0, 60, 160, 255)
            Else
                gl.Color4ub(255, 153, 0, 255) 'Orange
            End If
            ' Two floats short of a full vertex are dropped by the integer division; 12 floats
            ' draw 2 segments.
            gl.DrawArrays(gl.LINES, 0, Form1.plfsrf_VBOScale2.Length \ 3)

            gl.DisableClientState(gl.VERTEX_ARRAY)

            'Point at base
            If Form1.plfsrf_bAnimationControl = False Then
                gl.PointSize(10.0F)
                gl.Begin(gl.POINTS) 'draw points

                gl.Vertex3f(Form1.plfsrf_VBOScale2(0), Form1.plfsrf_VBOScale2(1), Form1.plfsrf_VBOScale2(2))

                gl.End()
            End If

            gl.Color4ub(0, 0, 0, 255)

        End Sub

        'Overrides for the required methods so that MyLine is never zoomed with "Zoom All" or "Zoom Window"
        Protected Overloads Overrides Function ComputeBoundingBox(ByVal tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean

            ' Shared min/max grown by 10 units per side, as for the other line entities.
            Dim boxMin_temp As New devDept.Geometry.Point3D

            boxMin_temp.X = Form1.plfsrf_BoundingBox_min.X - 10
            boxMin_temp.Y = Form1.plfsrf_BoundingBox_min.Y - 10
            boxMin_temp.Z = Form1.plfsrf_BoundingBox_min.Z - 10

            Dim boxMax_temp As New devDept.Geometry.Point3D

            boxMax_temp.X = Form1.plfsrf_BoundingBox_max.X + 10
            boxMax_temp.Y = Form1.plfsrf_BoundingBox_max.Y + 10
            boxMax_temp.Z = Form1.plfsrf_BoundingBox_max.Z + 10

            If Not (tTraversalParams.Transformation Is Nothing) AndAlso Not tTraversalParams.Transformation.IsIdentity Then

                Dim temp As New devDept.Geometry.Point3D

                temp.X = boxMin_temp.X
                temp.Y = boxMin_temp.Y
                temp.Z = boxMin_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMin_temp.X = temp.X
                boxMin_temp.Y = temp.Y
                boxMin_temp.Z = temp.Z

                temp.X = boxMax_temp.X
                temp.Y = boxMax_temp.Y
                temp.Z = boxMax_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMax_temp.X = temp.X
                boxMax_temp.Y = temp.Y
                boxMax_temp.Z = temp.Z

            End If

            boxMin = boxMin_temp
            boxMax = boxMax_temp

            Return True

        End Function

        Public Overrides Sub Dispose()

            MyBase.Dispose()

        End Sub

        Protected Overloads Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overloads Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            Return True
        End Function

    End Class

    'cutting outlines
    Public Class SRFOutlines

        Inherits devDept.Eyeshot.Entities.LinearPath

        Sub New()
            MyBase.New(New devDept.Geometry.Point3D() {})

        End Sub

        ''' <summary>
        ''' Orange 2 px lines from plfsrf_VBOOutlines. There is no length check, so an empty array
        ''' gives a count of 0 and nothing is drawn.
        ''' </summary>
        Protected Overloads Overrides Sub Render(ByVal rrenderparams As devDept.Eyeshot.RenderParams)

            gl.EnableClientState(gl.VERTEX_ARRAY)
            gl.VertexPointer(3, gl.FLOAT, 0, Form1.plfsrf_VBOOutlines)
            gl.LineWidth(2.0F)

            'Orange
            gl.ClearColor(0, 0, 0, 255)
            gl.Color4ub(255, 153, 0, 255)
            ' 15 floats give 5 vertices, so 2 lines; the fifth vertex has no partner and GL_LINES
            ' skips it.
            gl.DrawArrays(gl.LINES, 0, Form1.plfsrf_VBOOutlines.Length \ 3)

            gl.DisableClientState(gl.VERTEX_ARRAY)

            gl.Color4ub(0, 0, 0, 255)

        End Sub

        'Overrides for the required methods so that MyLine is never zoomed with "Zoom All" or "Zoom Window"
        Protected Overloads Overrides Function ComputeBoundingBox(ByVal tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean

            ' Shared min/max grown by 10 units per side.
            Dim boxMin_temp As New devDept.Geometry.Point3D

            boxMin_temp.X = Form1.plfsrf_BoundingBox_min.X - 10
            boxMin_temp.Y = Form1.plfsrf_BoundingBox_min.Y - 10
            boxMin_temp.Z = Form1.plfsrf_BoundingBox_min.Z - 10

            Dim boxMax_temp As New devDept.Geometry.Point3D

            boxMax_temp.X = Form1.plfsrf_BoundingBox_max.X + 10
            boxMax_temp.Y = Form1.plfsrf_BoundingBox_max.Y + 10
            boxMax_temp.Z = Form1.plfsrf_BoundingBox_max.Z + 10

            If Not (tTraversalParams.Transformation Is Nothing) AndAlso Not tTraversalParams.Transformation.IsIdentity Then

                Dim temp As New devDept.Geometry.Point3D

                temp.X = boxMin_temp.X
                temp.Y = boxMin_temp.Y
                temp.Z = boxMin_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMin_temp.X = temp.X
                boxMin_temp.Y = temp.Y
                boxMin_temp.Z = temp.Z

                temp.X = boxMax_temp.X
                temp.Y = boxMax_temp.Y
                temp.Z = boxMax_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMax_temp.X = temp.X
                boxMax_temp.Y = temp.Y
                boxMax_temp.Z = temp.Z

            End If

            boxMin = boxMin_temp
            boxMax = boxMax_temp

            Return True

        End Function

        Public Overrides Sub Dispose()

            MyBase.Dispose()

        End Sub

        Protected Overloads Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overloads Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            Return True
        End Function

    End Class

    'undeformed cutting paths
    Public Class SRFUndeformedLines

        Inherits devDept.Eyeshot.Entities.LinearPath

        Sub New()
            MyBase.New(New devDept.Geometry.Point3D() {})

        End Sub

        ''' <summary>
        ''' Orange 1 px lines from plfsrf_VBOUndeformedLines, every two vertices one segment.
        ''' </summary>
        Protected Overloads Overrides Sub Render(ByVal rrenderparams As devDept.Eyeshot.RenderParams)

            gl.EnableClientState(gl.VERTEX_ARRAY)
            gl.VertexPointer(3, gl.FLOAT, 0, Form1.plfsrf_VBOUndeformedLines)
            gl.LineWidth(1.0F)

            'Orange
            gl.ClearColor(0, 0, 0, 255)
            gl.Color4ub(255, 153, 0, 255)
            gl.DrawArrays(gl.LINES, 0, Form1.plfsrf_VBOUndeformedLines.Length \ 3)

            gl.DisableClientState(gl.VERTEX_ARRAY)

            gl.Color4ub(0, 0, 0, 255)

        End Sub

        'Overrides for the required methods so that MyLine is never zoomed with "Zoom All" or "Zoom Window"
        Protected Overloads Overrides Function ComputeBoundingBox(ByVal tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean

            Dim boxMin_temp As New devDept.Geometry.Point3D

            ' Beyond the 10-unit margin, X and Y also grow by half the tool diameter, Z does not.
            ' Example: min.X = 0 with diameter 20 gives -20, and max.X = 100 gives 120.
            boxMin_temp.X = Form1.plfsrf_BoundingBox_min.X - 10 - Form1.plfsrf_Tool_Diameter / 2
            boxMin_temp.Y = Form1.plfsrf_BoundingBox_min.Y - 10 - Form1.plfsrf_Tool_Diameter / 2
            boxMin_temp.Z = Form1.plfsrf_BoundingBox_min.Z - 10

            Dim boxMax_temp As New devDept.Geometry.Point3D

            boxMax_temp.X = Form1.plfsrf_BoundingBox_max.X + 10 + Form1.plfsrf_Tool_Diameter / 2
            boxMax_temp.Y = Form1.plfsrf_BoundingBox_max.Y + 10 + Form1.plfsrf_Tool_Diameter / 2
            boxMax_temp.Z = Form1.plfsrf_BoundingBox_max.Z + 10

            If Not (tTraversalParams.Transformation Is Nothing) AndAlso Not tTraversalParams.Transformation.IsIdentity Then

                Dim temp As New devDept.Geometry.Point3D

                temp.X = boxMin_temp.X
                temp.Y = boxMin_temp.Y
                temp.Z = boxMin_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMin_temp.X = temp.X
                boxMin_temp.Y = temp.Y
                boxMin_temp.Z = temp.Z

                temp.X = boxMax_temp.X
                temp.Y = boxMax_temp.Y
                temp.Z = boxMax_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMax_temp.X = temp.X
                boxMax_temp.Y = temp.Y
                boxMax_temp.Z = temp.Z

            End If

            boxMin = boxMin_temp
            boxMax = boxMax_temp

            Return True

        End Function

        Public Overrides Sub Dispose()

            MyBase.Dispose()

        End Sub

        Protected Overloads Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overloads Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            Return True
        End Function

    End Class

    'Deformed cutting paths
    Public Class SRFDeformedLines

        Inherits devDept.Eyeshot.Entities.LinearPath

        Sub New()
            MyBase.New(New devDept.Geometry.Point3D() {})

        End Sub

        ''' <summary>
        ''' Orange lines from plfsrf_VBODeformedLines at 3 px, wider than the 1 px undeformed paths.
        ''' </summary>
        Protected Overloads Overrides Sub Render(ByVal rrenderparams As devDept.Eyeshot.RenderParams)

            gl.EnableClientState(gl.VERTEX_ARRAY)
            gl.VertexPointer(3, gl.FLOAT, 0, Form1.plfsrf_VBODeformedLines)
            gl.LineWidth(3.0F)

            'Orange
            gl.ClearColor(0, 0, 0, 255)
            gl.Color4ub(255, 153, 0, 255)
            gl.DrawArrays(gl.LINES, 0, Form1.plfsrf_VBODeformedLines.Length \ 3)

            gl.DisableClientState(gl.VERTEX_ARRAY)

            gl.Color4ub(0, 0, 0, 255)

        End Sub

        'Overrides for the required methods so that MyLine is never zoomed with "Zoom All" or "Zoom Window"
        Protected Overloads Overrides Function ComputeBoundingBox(ByVal tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean

            Dim boxMin_temp As New devDept.Geometry.Point3D

            ' Same widened box as the undeformed paths: 10 units plus half the tool diameter in X
            ' and Y, 10 units in Z.
            boxMin_temp.X = Form1.plfsrf_BoundingBox_min.X - 10 - Form1.plfsrf_Tool_Diameter / 2
            boxMin_temp.Y = Form1.plfsrf_BoundingBox_min.Y - 10 - Form1.plfsrf_Tool_Diameter / 2
            boxMin_temp.Z = Form1.plfsrf_BoundingBox_min.Z - 10

            Dim boxMax_temp As New devDept.Geometry.Point3D

            boxMax_temp.X = Form1.plfsrf_BoundingBox_max.X + 10 + Form1.plfsrf_Tool_Diameter / 2
            boxMax_temp.Y = Form1.plfsrf_BoundingBox_max.Y + 10 + Form1.plfsrf_Tool_Diameter / 2
            boxMax_temp.Z = Form1.plfsrf_BoundingBox_max.Z + 10

            If Not (tTraversalParams.Transformation Is Nothing) AndAlso Not tTraversalParams.Transformation.IsIdentity Then

                Dim temp As New devDept.Geometry.Point3D

                temp.X = boxMin_temp.X
                temp.Y = boxMin_temp.Y
                temp.Z = boxMin_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMin_temp.X = temp.X
                boxMin_temp.Y = temp.Y
                boxMin_temp.Z = temp.Z

                temp.X = boxMax_temp.X
                temp.Y = boxMax_temp.Y
                temp.Z = boxMax_temp.Z

                temp = tTraversalParams.Transformation * temp

                boxMax_temp.X = temp.X
                boxMax_temp.Y = temp.Y
                boxMax_temp.Z = temp.Z

            End If

            boxMin = boxMin_temp
            boxMax = boxMax_temp

            Return True

        End Function

        Public Overrides Sub Dispose()

            MyBase.Dispose()

        End Sub

        Protected Overloads Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overloads Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            Return True
        End Function

    End Class

    'Faces
    Public Class SRFMesh

        Inherits devDept.Eyeshot.Entities.Mesh

        ''' <summary>
        ''' False until Compile allocates the buffers without an out-of-memory error; Render and
        ''' both sub-data updates check it together with the buffer id.
        ''' </summary>
        Dim SRFVideoMemoryAvailable As Boolean

        ''' <summary>
        ''' OpenGL buffer ids; 0 means not yet created, which Compile tests so that allocation
        ''' happens only once.
        ''' </summary>
        Dim SRFvertexBuffer As Integer
        Dim SRFLineBuffer As Integer

        ''' <summary>
        ''' Byte size of the vertex buffer, 32 bytes per element of plfsrf_VBOVertexData.
        ''' </summary>
        Dim SRFverticesSize As Integer
        Dim SRFnormalsSize As Integer
        Dim SRFcolorsSize As Integer

        ''' <summary>
        ''' A MulticolorSmooth mesh with empty triangle and vertex lists; the surface is drawn only
        ''' from the GPU buffers filled in Compile.
        ''' </summary>
        Sub New()
            MyBase.New(natureType.MulticolorSmooth)

            Triangles = New IndexTriangle() {}
            Vertices = New Point3D() {}

        End Sub

        ''' <summary>
        ''' Allocates both buffers on the first call after construction or Dispose; later calls
        ''' change nothing, so a new length of plfsrf_VBOVertexData is not reflected until the
        ''' buffers are deleted and Compile runs again.
        ''' </summary>
        Public Overloads Overrides Sub Compile(ByVal ccompileparams As CompileParams)

            If SRFvertexBuffer = 0 Then

                'Creation of the ID for the new buffer
                Dim glBuffers As Integer() = gl.GenBuffersARB(2)
                SRFvertexBuffer = glBuffers(0)
                SRFLineBuffer = glBuffers(1)

                'Estimated of the size
                SRFverticesSize = Form1.plfsrf_VBOVertexData.Length * 32

                'Create OpenGL Vertex Buffer for vertices
                gl.BindBufferARB(gl.ARRAY_BUFFER, SRFvertexBuffer)
                ' Each element is 32 bytes: position as 3 floats (bytes 0-11), normal as 3 floats
                ' (12-23), color as 3 bytes (24-26), the rest unused. 400 elements give 12,800
                ' bytes. The store is reserved empty with a STREAM_DRAW hint, filled at once, and
                ' later patched by the Assign_New_SubData_ methods.
                gl.BufferData(gl.ARRAY_BUFFER, SRFverticesSize, IntPtr.Zero, gl.STREAM_DRAW)
                gl.BufferSubData(gl.ARRAY_BUFFER, 0, SRFverticesSize, Form1.plfsrf_VBOVertexData)
                ' Unbinding stops later pointer calls from other entities being taken as offsets
                ' into this buffer.
                gl.BindBufferARB(gl.ARRAY_BUFFER, 0)

                'Create OpenGL Vertex Buffer for lines
                gl.BindBufferARB(gl.ELEMENT_ARRAY_BUFFER, SRFLineBuffer)
                ' Indices are 32-bit, 4 bytes each, matching UNSIGNED_INT in Render; each pair of
                ' indices is one mesh line.
                gl.BufferData(gl.ELEMENT_ARRAY_BUFFER, Form1.plfsrf_LineIndices.Length * 4, Form1.plfsrf_LineIndices, gl.STATIC_DRAW)
                gl.BindBufferARB(gl.ELEMENT_ARRAY_BUFFER, 0)

                'check if there is enough video memory to display the mesh
                'if the model was saved with a lower resolution no problem
                If gl.GetError() = gl.OUT_OF_MEMORY Then

                    ' On out-of-memory the user gets a message suggesting opening the file at
                    ' reduced resolution, and surface drawing is switched off.
                    Dim strGLerr As String

                    ' German text when plfall_iLanguage is Deutsch, English for every other value.
                    If Form1.plfall_iLanguage = Form1.eLanguage.Deutsch Then
                        strGLerr = "Der vorhandene Grafikkartenspeicher reicht zum Anzeigen der Datei nicht aus." & vbNewLine & vbNewLine & _
                        "Die Datei kann eventuell mit verringerter Auflösung erfolgreich" & vbNewLine & _
                        "angezeigt werden. Öffnen > Dateityp: " & vbNewLine & vbNewLine & _
                        """renlania/VIEW Oberfläche (*.plfsrf) mit 1/2 Auflösung"" oder" & vbNewLine & _
                        """renlania/VIEW Oberfläche (*.plfsrf) mit 1/4 Auflösung""" & vbNewLine
                    Else
                        strGLerr = "Insufficient video memory to display the file." & vbNewLine & vbNewLine & _
                        "The file may successfully be opened with a reduced resolution." & vbNewLine & _
                        "Open > File Type: " & vbNewLine & vbNewLine & _
                        """renlania/VIEW Surface (*.plfsrf) with 1/2 resolution"" or" & vbNewLine & _
                        """renlania/VIEW Surface (*.plfsrf) with 1/4 resolution""" & vbNewLine
                    End If

                    MsgBox(strGLerr, MsgBoxStyle.Exclamation, "renlania/VIEW")

                    ' With this False, Render draws none of the surface and the sub-data updates
                    ' do nothing, while the buffer ids stay allocated until Dispose.
                    SRFVideoMemoryAvailable = False

                Else
                    SRFVideoMemoryAvailable = True
                End If

            End If

        End Sub

        ''' <summary>
        ''' Overwrites vertices_count elements starting at element vertices_offset with the first
        ''' vertices_count elements of plfsrf_VBOVertexData_CopyArray. Both values count elements
        ''' and are turned into bytes by * 32: offset 100 and count 50 write bytes 3,200 to 4,799.
        ''' Offset plus count must stay within the length used in Compile, or OpenGL rejects the
        ''' write.
        ''' </summary>
        Public Sub Assign_New_SubData_Surface( _
        ByVal vertices_offset As Integer, _
        ByVal vertices_count As Integer)

            ' Does nothing before Compile or after an out-of-memory failure.
            If SRFvertexBuffer <> 0 And SRFVideoMemoryAvailable = True Then

                'write new data into the reserved video memory
                gl.BindBufferARB(gl.ARRAY_BUFFER, SRFvertexBuffer)
                gl.BufferSubData(gl.ARRAY_BUFFER, vertices_offset * 32, vertices_count * 32, Form1.plfsrf_VBOVertexData_CopyArray)
                gl.BindBufferARB(gl.ARRAY_BUFFER, 0)

            End If

        End Sub

        ''' <summary>
        ''' Same as the surface update but copies from plfsrf_Walls_CopyArray, so wall vertices live
        ''' in the same vertex buffer as the surface.
        ''' </summary>
        Public Sub Assign_New_SubData_Walls( _
        ByVal vertices_offset As Integer, _
        ByVal vertices_count As Integer)

            If SRFvertexBuffer <> 0 And SRFVideoMemoryAvailable = True Then

                'write new data into the reserved video memory
                gl.BindBufferARB(gl.ARRAY_BUFFER, SRFvertexBuffer)
                gl.BufferSubData(gl.ARRAY_BUFFER, vertices_offset * 32, vertices_count * 32, Form1.plfsrf_Walls_CopyArray)
                gl.BindBufferARB(gl.ARRAY_BUFFER, 0)

            End If

        End Sub

        ''' <summary>
        ''' Sets a Phong material and shader through the library, draws the vertex buffer as quads
        ''' with per-vertex color and normal, and optionally overlays the mesh lines. When the
        ''' buffer is missing or memory ran out, only the final color reset runs.
        ''' </summary>
        Protected Overloads Overrides Sub Render(ByVal ddata As devDept.Eyeshot.RenderParams)

            ddata.RenderContext.SetMaterial(Color.Red, Color.Blue, Color.FromArgb(20, 20, 20), Color.FromArgb(130, 130, 130), 0.12F, False)

            ddata.RenderContext.SetShader(shaderType.ShadePhong, Nothing, False)

            If SRFvertexBuffer <> 0 And SRFVideoMemoryAvailable = True Then

                ' With COLOR_MATERIAL the per-vertex colors act as the diffuse material; two-sided
                ' lighting also lights back faces, and NORMALIZE rescales normals to unit length
                ' after transforms.
                gl.Color4ub(255, 255, 255, 255)
                gl.ColorMaterial(gl.FRONT_AND_BACK, gl.DIFFUSE)
                gl.LightModeli(gl.LIGHT_MODEL_TWO_SIDE, 1)
                gl.Enable(gl.COLOR_MATERIAL)
                gl.Enable(gl.NORMALIZE)
                ' While the buffer is bound, the pointer arguments below are byte offsets into it
                ' rather than memory addresses.
                gl.BindBufferARB(gl.ARRAY_BUFFER, SRFvertexBuffer)
                gl.EnableClientState(gl.VERTEX_ARRAY)
                gl.EnableClientState(gl.COLOR_ARRAY)
                gl.EnableClientState(gl.NORMAL_ARRAY)
                ' Stride 32 with offsets 0, 12 and 24 matches the element layout written in
                ' Compile.
                gl.VertexPointer(3, gl.FLOAT, 32, 0)
                gl.NormalPointer(gl.FLOAT, 32, 12)
                gl.ColorPointer(3, gl.UNSIGNED_BYTE, 32, 24)
                ' Count is the element count of plfsrf_VBOVertexData, and each four consecutive
                ' vertices form one quad: 400 vertices give 100 quads.
                gl.DrawArrays(gl.QUADS, 0, Form1.plfsrf_VBOVertexData.Length) 'XS23
                ' Color and normal arrays are switched off but the vertex array and buffer stay
                ' bound, so the mesh lines below index the same positions.
                gl.DisableClientState(gl.COLOR_ARRAY)
                gl.DisableClientState(gl.NORMAL_ARRAY)
                gl.Disable(gl.COLOR_MATERIAL)
                gl.Disable(gl.NORMALIZE)

                If Form1.plfsrf_bShowMesh = True Then

                    ' Alpha 128 with this blend function draws the lines at about half opacity
                    ' over the shaded surface.
                    gl.Enable(gl.BLEND)
                    gl.BlendFunc(gl.SRC_ALPHA, gl.ONE_MINUS_SRC_ALPHA)

                    gl.BindBufferARB(gl.ELEMENT_ARRAY_BUFFER, SRFLineBuffer)
                    gl.LineWidth(1.0F)

                    ' Mesh color 0 gives white lines, any other value black.
                    Select Case Form1.plfsrf_iMeshColor          'Define Meshcolor
                        Case 0
                            gl.ClearColor(255, 255, 255, 128)
                            gl.Color4ub(255, 255, 255, 128)
                        Case Else
                            gl.ClearColor(0, 0, 0, 128)
                            gl.Color4ub(0, 0, 0, 128)
                    End Select

                    ' The final 0 is a byte offset into the bound index buffer; every index is
                    ' drawn, taken in pairs as lines.
                    gl.DrawElements(gl.LINES, Form1.plfsrf_LineIndices.Length, gl.UNSIGNED_INT, 0)

                End If

                ' Cleanup runs whether or not the mesh was shown, leaving both buffer targets
                ' unbound and blending off.
                gl.Disable(gl.BLEND)
                gl.DisableClientState(gl.VERTEX_ARRAY)
                gl.BindBufferARB(gl.ARRAY_BUFFER, 0)
                gl.BindBufferARB(gl.ELEMENT_ARRAY_BUFFER, 0)

            End If

            ' Leaves the current color red for whatever draws next.
            gl.Color4ub(255, 0, 0, 255)

        End Sub

        ''' <summary>
        ''' The isocurve and wireframe passes draw nothing for this entity.
        ''' </summary>
        Protected Overloads Overrides Sub DrawIsocurves(ByVal data As DrawParams)

        End Sub

        Protected Overloads Overrides Sub DrawWireframe(ByVal ddata As DrawParams)

        End Sub

        ''' <summary>
        ''' Draw reuses Render, so the buffer-based surface also appears in the normal draw path.
        ''' </summary>
        Protected Overloads Overrides Sub Draw(ByVal ddata As DrawParams)

            Render(ddata)

        End Sub

        ''' <summary>
        ''' The shadow and selection passes are empty, so the surface draws nothing into them.
        ''' </summary>
        Protected Overloads Overrides Sub DrawForShadow(ByVal data As RenderParams)

        End Sub

        Protected Overloads Overrides Sub DrawForSelection(ByVal data As GfxDrawForSelectionParams)

        End Sub

        ''' <summary>
        ''' While the entity is selected the base shader is not set, leaving whatever shader is
        ''' current.
        ''' </summary>
        Protected Overrides Sub SetShader(ByVal data As DrawParams)

            If Not Selected Then

                MyBase.SetShader(data)

            End If

        End Sub

        ''' <summary>
        ''' Selected-state drawing is empty.
        ''' </summary>
        Protected Overloads Overrides Sub DrawSelected(ByVal ddata As DrawParams)

        End Sub

        ''' <summary>
        ''' Deletes both buffer ids and zeroes them so the next Compile allocates fresh buffers;
        ''' deleting id 0, as when Compile never ran, is ignored by OpenGL.
        ''' </summary>
        Public Overrides Sub Dispose()

            Dim glBuffers(1) As Integer
            glBuffers(0) = SRFvertexBuffer
            glBuffers(1) = SRFLineBuffer
            gl.DeleteBuffersARB(glBuffers)
            SRFvertexBuffer = 0
            SRFLineBuffer = 0

            MyBase.Dispose()

        End Sub

        'Overrides for the required methods so that MySolid is never zoomed with "Zoom All" or "Zoom Window"
        Protected Overloads Overrides Function ComputeBoundingBox(ByVal tTraversalParams As devDept.Eyeshot.TraversalParams, ByRef boxMin As devDept.Geometry.Point3D, ByRef boxMax As devDept.Geometry.Point3D) As Boolean

            ' Unlike the line entities, the mesh box is the shared min/max with no margin added.
            Dim boxMin_temp As New devDept.Geometry.Point3D
            Dim boxMax_temp As New devDept.Geometry.Point3D

            If tTraversalParams.Transformation Is Nothing OrElse tTraversalParams.Transformation.IsIdentity Then

                boxMin_temp = Form1.plfsrf_BoundingBox_min
                boxMax_temp = Form1.plfsrf_BoundingBox_max

            Else

                ' Only the two corner points go through the transform.
                boxMin_temp = tTraversalParams.Transformation * Form1.plfsrf_BoundingBox_min
                boxMax_temp = tTraversalParams.Transformation * Form1.plfsrf_BoundingBox_max

            End If

            boxMin = boxMin_temp
            boxMax = boxMax_temp

            Return True

        End Function

        ''' <summary>
        ''' True from every frustum test keeps the mesh from being culled, since its own vertex list
        ''' is empty.
        ''' </summary>
        Protected Overloads Overrides Function InsideOrCrossingFrustum(ByVal ffrustumparams As FrustumParams) As Boolean
            Return True
        End Function

        Protected Overloads Overrides Function AllVerticesInFrustum(ByVal data As FrustumParams) As Boolean
            Return True
        End Function

        Public Overloads Overrides Function IsInFrustum(ByVal data As FrustumParams, ByVal center As Point3D, ByVal radius As Double) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Empty override; no camera-axis offset is computed for this entity.
        ''' </summary>
        Protected Overloads Overrides Sub ComputeOffsetOnCameraAxes(ByVal oOffsetOnCameraAxesParams As OffsetOnCameraAxesParams)

        End Sub

    End Class

End Module
