' Wraps an ACadSharp TextEntity for the drawing list. The constructor registers it and substitutes
' amd.amu strings in Ent.Value once, in place, so every later draw and bounding box sees the
' rewritten text. Draw shares ActiveDocHost.TextObj with all other texts and loads this entity's
' fields into it before each drawalt. When the text would be small on screen, it draws a closed
' outline box instead.
Imports Tao.OpenGl
Imports ACadSharp
Imports ACadSharp.Entities
Namespace ObjLib
Public Class cadText
    Inherits cadEntity


    Public Ent As Entities.TextEntity


    Public Sub New()


    End Sub
    Dim txtStyle As TextStylesInfo

    Public Sub New(ByVal acadent As Entities.TextEntity)
        Ent = acadent



        DwgShowClass.EntList.Add(Me)
        Entsharp = acadent


        Dim i As Integer

        Dim c As String
        Do
            ' InStr is 1-based and returns 0 when amd.amu.aGb is absent. That ends the constructor
            ' at once and skips the final Replace.
            i = InStr(Ent.Value, amd.amu.aGb)
            If i = 0 Then Exit Sub

            ' The character two places after the match's start picks which substitution runs. Each
            ' Replace rewrites every occurrence of its pattern, and then the search restarts from
            ' the beginning.
            c = Mid$(Ent.Value, i + 2, 1)

            Select Case c
                Case amd.amu.zh
                    Ent.Value = Replace(Ent.Value, amd.amu.aGC, amd.amu.aay)

                Case amd.amu.zo
                    Ent.Value = Replace(Ent.Value, amd.amu.aGc, amd.amu.aaV)

                Case amd.amu.zg
                    Ent.Value = Replace(Ent.Value, amd.amu.aGD, amd.amu.aaq)

                Case amd.amu.ZU
                    Ent.Value = Replace(Ent.Value, amd.amu.aGd, amd.amu.aay)

                Case amd.amu.zB
                    Ent.Value = Replace(Ent.Value, amd.amu.aGE, amd.amu.aaV)

                Case amd.amu.ZT
                    Ent.Value = Replace(Ent.Value, amd.amu.aGe, amd.amu.aaq)

                Case amd.amu.zc
                    Ent.Value = Replace(Ent.Value, amd.amu.aGF, amd.amu.BH)

                Case amd.amu.zR
                    Ent.Value = Replace(Ent.Value, amd.amu.aGf, amd.amu.BH)

                ' An unrecognised character ends the loop, and every remaining amd.amu.aGb is then
                ' replaced in one step below.
                Case Else
                    Exit Do

            End Select

        Loop
        Ent.Value = Replace(Ent.Value, amd.amu.aGb, amd.amu.BH)


    End Sub

    Public Overrides Sub MoveEnd(dx As Double, dy As Double)

        Ent.InsertPoint += CadDraw.MoveOffset


    End Sub
    Public Overrides Sub CalcBoundingBox()

        BBox.X = Ent.InsertPoint.X
        BBox.Y = Ent.InsertPoint.Y
        BBox.Width = Ent.Value.Length * Ent.Height
        BBox.Height = Ent.Height


    End Sub
    Public Overrides Sub Draw(insert_mode As Boolean)


        With Ent
            ' This uses the same screen-size threshold as cadMText: Height 2 needs a scaleFactor
            ' above 5 to be drawn as text.
            If .Height * ActiveDocHost.scaleFactor > 10 Then


                With ActiveDocHost.TextObj
                    ' ActiveDocHost.TextObj is shared, so each text sets its fields before drawing. The
                    ' style is fetched only when the name differs.
                    If ActiveDocHost.TextObj.TextStyle.Name <> Ent.Style.Name Then

                        If CallByName(CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get), amd.amu.qj, CallType.Get, Ent.Style.Name) Then
                            .TextStyle = CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get).GetTextStyle(Ent.Style.Name)
                        Else
                            ' The fallback style is fetched on first need and kept for this
                            ' object.
                            If txtStyle Is Nothing Then txtStyle = CallByName(ActiveDocHost.ActiveDoc1, amd.amu.Cj, CallType.Get).GetTextStyle(amd.amu.Ge)
                            .TextStyle = txtStyle
                        End If
                    End If
                    .textStr = Ent.Value
                    .FontSize = Ent.Height
                    ' Converts radians to degrees, e.g. a rotation of π becomes 180.
                    .Angle = New Vector(0, 0, Ent.Rotation * 180 / Math.PI)
                    .Origin = New Vector(Ent.InsertPoint.X, Ent.InsertPoint.Y, 0)
                    .drawalt()

                End With

            Else

                Gl.glBegin(Gl.GL_LINE_LOOP)


                Gl.glVertex2f(Ent.InsertPoint.X, Ent.InsertPoint.Y - Ent.Height / 2)
                ' The outline is a closed box three heights wide, centred on the insert Y. Height
                ' 2 at (0,0) spans from (0,-1) to (6,1).
                Gl.glVertex2f(Ent.InsertPoint.X + Ent.Height * 3, Ent.InsertPoint.Y - Ent.Height / 2)

                Gl.glVertex2f(Ent.InsertPoint.X + Ent.Height * 3, Ent.InsertPoint.Y + Ent.Height / 2)
                Gl.glVertex2f(Ent.InsertPoint.X, Ent.InsertPoint.Y + Ent.Height / 2)

                Gl.glEnd()

            End If

        End With



    End Sub

End Class
End Namespace
