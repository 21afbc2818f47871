' Wraps an ACadSharp MText entity so it can be listed, moved and drawn through OpenGL. The
' constructor registers the object in DwgShowClass.EntList, takes a display-list id from
' ActiveDocHost and compiles that list at once through regentext. drawalt does the drawing, either
' as full text through its own ObjLib.Mtext drawer or as a placeholder when the text would be
' small on screen. Draw only replays the compiled list, so changes to Ent appear only after
' regentext runs again.
Imports Tao.OpenGl
Imports ACadSharp
Imports ACadSharp.Entities
Namespace ObjLib
Public Class cadMText
    Inherits cadEntity

    Public Ent As Entities.MText


    Public Sub New()


    End Sub

    Public Sub New(ByVal acadent As Entities.MText)
        Ent = acadent


        DwgShowClass.EntList.Add(Me)
        Entsharp = acadent


        ' This also sets the style of the shared ActiveDocHost.TextObj, which cadText uses for drawing.
        Dim defaultStyle = CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get).GetTextStyle(amd.amu.Ge)
        ActiveDocHost.TextObj.TextStyle = defaultStyle
        mtextDrawer.TextStyle = defaultStyle

        ' The id is kept for the object's lifetime, and regentext deletes and recompiles under
        ' this same id.
        myGLid = ActiveDocHost.GetGlID()

        regentext()


    End Sub
    Dim myGLid As Integer
    Dim mtextDrawer As New ObjLib.Mtext

    Public Overrides Sub MoveEnd(dx As Double, dy As Double)

        Ent.InsertPoint += CadDraw.MoveOffset

    End Sub

    ''' <summary>
    ''' This frees the id's previous contents and records a fresh list. The size test uses
    ''' ActiveDocHost.scaleFactor as it is now, so zooming does not switch between text and outline until
    ''' the next call.
    ''' </summary>
    Public Sub regentext()

        ' This call draws at once, outside any list, in addition to the compiled copy below.
        drawalt()

        Gl.glDeleteLists(myGLid, 1)

        Gl.glNewList(myGLid, Gl.GL_COMPILE)

        drawalt()

        Gl.glEndList()

    End Sub

    Dim txtStyle As TextStylesInfo

    Public Sub drawalt()
        ' This fallback style is fetched once and reused whenever the entity's own style lookup
        ' does not pass.
        If txtStyle Is Nothing Then txtStyle = CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get).GetTextStyle(amd.amu.Ge)

        With Ent
            ' Height 2.5 at scaleFactor 5 gives 12.5, so real text is drawn; at scaleFactor 4 it
            ' gives 10, which is not above 10, so the placeholder is drawn.
            If .Height * ActiveDocHost.scaleFactor > 10 Then

                With mtextDrawer



                    If mtextDrawer.TextStyle Is Nothing Then

                        If CallByName(CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get), amd.amu.qj, CallType.Get, Ent.Style.Name) Then
                            mtextDrawer.TextStyle = CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get).GetTextStyle(Ent.Style.Name)
                        Else
                            mtextDrawer.TextStyle = txtStyle
                        End If
                    ElseIf mtextDrawer.TextStyle.Name <> Ent.Style.Name Then
                        ' This is reached only when the drawer's style name differs from the
                        ' entity's. If the fallback is taken and its name also differs, this
                        ' lookup repeats on every call.
                        If CallByName(CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get), amd.amu.qj, CallType.Get, Ent.Style.Name) Then
                            mtextDrawer.TextStyle = CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get).GetTextStyle(Ent.Style.Name)
                        Else
                            mtextDrawer.TextStyle = txtStyle
                        End If

                    End If
                    ' Converts radians to degrees, e.g. π/2 becomes 90.
                    .Rotation = Ent.Rotation * 180 / Math.PI

                    .MLineWidth = Ent.RectangleWidth
                    .AttachmentPoint = Ent.AttachmentPoint
                    .MlineSpacing = Ent.LineSpacing
                    .textStr = Ent.Value
                    .UnformattedText = Ent.Value
                    .FontSize = Ent.Height
                    .Angle = New Vector(0, 0, Ent.Rotation * 180 / Math.PI)
                    .Origin = New Vector(Ent.InsertPoint.X, Ent.InsertPoint.Y, 0)
                    ._Color = New AciColor(Ent.Color.Index)

                    .RegenTextData()
                    .BBoxupdate()
                    .regen()

                    .drawalt()


                End With

            Else

                Gl.glBegin(Gl.GL_LINES)

                ' GL_LINES pairs vertices, so these four draw only the bottom and top edges. Each
                ' is HorizontalWidth long and sits VerticalHeight/2 from the insert Y.
                Gl.glVertex2f(Ent.InsertPoint.X, Ent.InsertPoint.Y - Ent.VerticalHeight / 2)
                Gl.glVertex2f(Ent.InsertPoint.X + Ent.HorizontalWidth, Ent.InsertPoint.Y - Ent.VerticalHeight / 2)

                Gl.glVertex2f(Ent.InsertPoint.X + Ent.HorizontalWidth, Ent.InsertPoint.Y + Ent.VerticalHeight / 2)
                Gl.glVertex2f(Ent.InsertPoint.X, Ent.InsertPoint.Y + Ent.VerticalHeight / 2)

                Gl.glEnd()

            End If

        End With

    End Sub
    Public Overrides Sub CalcBoundingBox()

        BBox.X = Ent.InsertPoint.X
        BBox.Y = Ent.InsertPoint.Y
        ' Rough size: five characters at height 2 give a 10-by-2 box starting at the insert point.
        BBox.Width = Ent.Value.Length * Ent.Height
        BBox.Height = Ent.Height


    End Sub


    Public Overrides Sub Draw(insert_mode As Boolean)
        Gl.glCallList(myGLid)

    End Sub

End Class
End Namespace
