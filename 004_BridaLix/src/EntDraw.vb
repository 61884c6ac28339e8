''' <summary>
''' Holds one drawing entity (line, arc, circle, point or lightweight polyline) read from DXF
''' group-code text, and answers geometric questions about it. SetDxfEntStr is the entry point: it
''' fills the fields, builds Pos and labels each point's Tag, and the other properties assume it has
''' run. Pos(0) is the start point for lines and the centre for arcs and circles, and arcs also get
''' their start and end points appended. The bounds, midpoint, start/end and hit-test members branch
''' on the upper-cased EntType and treat StartAngle and EndAngle as angles from +X, compared against
''' multiples of Math.PI.
''' </summary>
Public Structure EntDraw
    '高速処理のために一応全部Publicで
    Dim EntType As String   '"Line","Arc","Circle","Point",Cross(交点呼び出し仮想点)
    Dim Layer As String
    Dim LineType As String
    Dim RGB() As Integer
    ''' <summary>
    ''' After SetDxfEntStr this holds the line endpoints or polyline vertices in order, or the
    ''' centre first for arcs, circles and points; arcs then get their start and end appended,
    ''' giving three entries.
    ''' </summary>
    Dim Pos As List(Of Point2D)    'それぞれの開始座標
    Dim Radius As Double    '半径(原点はPos0)
    Dim StartAngle As Double    '始点角度(原点はPos0)
    Dim EndAngle As Double    '終点角度
    Dim L_Width As Integer  'かさは単純に太くする時の太さ
    Dim VarText As String
    Dim Tag As String       '必要に応じて何でも入れられる未定
    Dim TgrErr As Boolean   '拾う事(Tgr建てる)の可否(スレまでの距離等)
    ''' <summary>
    ''' Cache behind Inf; empty means it has not been computed yet.
    ''' </summary>
    Dim VarInf As String
    ''' <summary>
    ''' Copies field by field, but RGB and Pos are reference types, so the copy shares the same
    ''' array and list with the original; TgrErr and VarInf stay at their defaults.
    ''' </summary>
    ReadOnly Property Clone As EntDraw
        Get
            Dim Ret As New EntDraw
            With Me
                Ret.EntType = .EntType
                Ret.Layer = .Layer
                Ret.LineType = .LineType
                Ret.RGB = .RGB
                Ret.Pos = .Pos
                Ret.Radius = .Radius
                Ret.StartAngle = .StartAngle
                Ret.EndAngle = .EndAngle
                Ret.L_Width = .L_Width
                Ret.VarText = .VarText
                Ret.Tag = .Tag
            End With
            Return Ret
        End Get
    End Property
    ''' <summary>
    ''' For an arc the leftmost candidate is the nearer endpoint, unless the arc passes angle π,
    ''' where the circle's leftmost point lies.
    ''' </summary>
    ReadOnly Property MinX() As Double
        Get
            If UCase(EntType) = "CIRCLE" Then Return Pos(0).X - Radius
            Dim Buf As Double = PosStart.X
            If PosEnd.X < Buf Then Buf = PosEnd.X
            If UCase(EntType) <> "ARC" Then Return Buf
            If StartAngle <= Math.PI And EndAngle >= Math.PI Then Return Pos(0).X - Radius
            ' A wrapping arc (StartAngle > EndAngle, running through 0) covers π if either part
            ' reaches it: start 3π/4, end π/4 passes π, while start 3π/2, end π/2 does not and
            ' falls through to the endpoints.
            If StartAngle > EndAngle And (EndAngle >= Math.PI Or StartAngle <= Math.PI) Then Return Pos(0).X - Radius
            Return Buf
        End Get
    End Property
    ''' <summary>
    ''' Uses the same tests as MinX but returns the point; types other than CIRCLE, LINE and ARC
    ''' fall through with X and Y at 0.
    ''' </summary>
    ReadOnly Property PosMinX As Point2D       'X最小の座標(Tag付き)
        Get
            Dim Ret As New Point2D
            Ret.Tag = "PosMinX"
            Select Case UCase(EntType)
                Case "CIRCLE"
                    Ret.SetXY(Pos(0).X - Radius, Pos(0).Y)
                Case "LINE"
                    Ret.SetXY(PosStart.X, PosStart.Y)
                    If PosEnd.X < Ret.X Then Ret.SetXY(PosEnd.X, PosEnd.Y)
                Case "ARC" '円弧は要注意
                    ' And binds tighter than Or, so this is the two MinX arc tests joined.
                    If StartAngle <= Math.PI And EndAngle >= Math.PI Or StartAngle > EndAngle And (EndAngle >= Math.PI Or StartAngle <= Math.PI) Then
                        Ret.SetXY(Pos(0).X - Radius, Pos(0).Y)
                    Else
                        Ret.SetXY(PosStart.X, PosStart.Y)
                        If PosEnd.X < Ret.X Then Ret.SetXY(PosEnd.X, PosEnd.Y)
                    End If
            End Select
            Return Ret
        End Get
    End Property
    ''' <summary>
    ''' Mirrors MinX, with the circle's lowest point at angle 3π/2.
    ''' </summary>
    ReadOnly Property MinY() As Double
        Get
            If UCase(EntType) = "CIRCLE" Then Return Pos(0).Y - Radius
            Dim Buf As Double = PosStart.Y
            If PosEnd.Y < Buf Then Buf = PosEnd.Y
            If UCase(EntType) <> "ARC" Then Return Buf
            If StartAngle <= Math.PI * 3 / 2 And EndAngle >= Math.PI * 3 / 2 Then Return Pos(0).Y - Radius
            If StartAngle > EndAngle And (EndAngle >= Math.PI * 3 / 2 Or StartAngle <= Math.PI * 3 / 2) Then Return Pos(0).Y - Radius
            Return Buf
        End Get
    End Property
    ReadOnly Property MaxX() As Double
        Get
            If UCase(EntType) = "CIRCLE" Then Return Pos(0).X + Radius
            Dim Buf As Double = PosStart.X
            If PosEnd.X > Buf Then Buf = PosEnd.X
            If UCase(EntType) <> "ARC" Then Return Buf
            ' With angles below 2π, an arc includes angle 0, the rightmost point, exactly when it
            ' wraps; for example start 3π/2, end π/2.
            If StartAngle > EndAngle Then Return Pos(0).X + Radius
            Return Buf
        End Get
    End Property
    ''' <summary>
    ''' Circles, points and polylines reach Case Else; Nothing for a structure yields a default
    ''' Point2D at (0,0).
    ''' </summary>
    ReadOnly Property MidWay() As Point2D       '各中央
        Get
            Dim Ret As New Point2D
            Select Case UCase(EntType)
                Case "LINE"     'Tagは入れない
                    Ret.X = (PosStart.X + PosEnd.X) * 0.5
                    Ret.Y = (PosStart.Y + PosEnd.Y) * 0.5
                Case "ARC"
                    ' The middle angle is the average of the two angles. For example, 0 and π/2
                    ' give π/4. An arc that wraps past 0 has its middle on the opposite side.
                    Dim ArcAng As Double = (StartAngle + EndAngle) * 0.5
                    ' For example, start 3π/2 and end π/2 average to π; adding π gives 2π, the
                    ' rightmost point, which this wrapped arc passes through.
                    If StartAngle > EndAngle Then ArcAng += Math.PI
                    Ret.X = Pos(0).X + Math.Cos(ArcAng) * Radius
                    Ret.Y = Pos(0).Y + Math.Sin(ArcAng) * Radius
                Case Else
                    Return Nothing
            End Select
            Return Ret
        End Get
    End Property
    ReadOnly Property PosMaxX As Point2D       'X最大の座標(Tag付き)
        Get
            Dim Ret As New Point2D
            Ret.Tag = "PosMaxX"
            Select Case UCase(EntType)
                Case "CIRCLE"
                    Ret.SetXY(Pos(0).X + Radius, Pos(0).Y)
                Case "LINE"
                    Ret.SetXY(PosStart.X, PosStart.Y)
                    If PosEnd.X > Ret.X Then Ret.SetXY(PosEnd.X, PosEnd.Y)
                Case "ARC" '円弧は要注意
                    ' Same wrap test as MaxX.
                    If StartAngle > EndAngle Then
                        Ret.SetXY(Pos(0).X + Radius, Pos(0).Y)
                    Else
                        Ret.SetXY(PosStart.X, PosStart.Y)
                        If PosEnd.X > Ret.X Then Ret.SetXY(PosEnd.X, PosEnd.Y)
                    End If
            End Select
            Return Ret
        End Get
    End Property
    ''' <summary>
    ''' Mirrors MinX, using the topmost angle π/2.
    ''' </summary>
    ReadOnly Property MaxY() As Double
        Get
            If UCase(EntType) = "CIRCLE" Then Return Pos(0).Y + Radius
            Dim Buf As Double = PosStart.Y
            If PosEnd.Y > Buf Then Buf = PosEnd.Y
            If UCase(EntType) <> "ARC" Then Return Buf
            If StartAngle <= Math.PI / 2 And EndAngle >= Math.PI / 2 Then Return Pos(0).Y + Radius
            If StartAngle > EndAngle And (EndAngle > Math.PI / 2 Or StartAngle <= Math.PI / 2) Then Return Pos(0).Y + Radius
            Return Buf
        End Get
    End Property
    ''' <summary>
    ''' Var has the entity name on its first line, then alternating DXF group-code and value lines
    ''' joined by vbNewLine. The fields are reset, the codes are matched, and then Pos is built and
    ''' tagged by type.
    ''' </summary>
    Sub SetDxfEntStr(ByVal Var As String)
        Dim Arr() As String = Split(Var, vbNewLine)
        EntType = UCase(Arr(0))
        VarText = ""
        LineType = ""
        ' Each channel stays at 255 unless a group 62 colour gives three values.
        RGB = {&HFF, &HFF, &HFF}
        Dim ListPX As New List(Of Double)
        Dim ListPY As New List(Of Double)
        ' Each pass reads a code line at i and its value at i+1; stopping at UBound - 1 keeps i+1
        ' in range.
        For i As Integer = 1 To UBound(Arr) - 1 Step 2
            Dim AccV As String = Arr(i)
            Dim ValV As String = Arr(i + 1)
            ' Codes arrive right-aligned, so both padded widths of each code are accepted.
            Select Case AccV
                Case "  1", "   1" : VarText = ValV
                Case "  8", "   8" : Layer = ValV
                Case "  6", "   6" : LineType = ValV
                Case " 62", "  62"
                    Dim NewCol() As Integer = AciToRgb(Val(ValV))
                    If NewCol.Length = 3 Then RGB = NewCol
                ' Codes 10/11 and 20/21 feed separate lists, and the n-th X is paired with the
                ' n-th Y below, so X and Y codes must appear in matching order.
                Case " 10", "  10" : ListPX.Add(Val(ValV))
                Case " 11", "  11" : ListPX.Add(Val(ValV))
                Case " 20", "  20" : ListPY.Add(Val(ValV))
                Case " 21", "  21" : ListPY.Add(Val(ValV))
                Case " 40", "  40" : Radius = Val(ValV)
                Case " 50", "  50" : StartAngle = Val(ValV) * 0.0174532925199433
                Case " 51", "  51" : EndAngle = Val(ValV) * 0.0174532925199433
                Case "370", " 370" : L_Width = Val(ValV)
                ' An unknown code cancels one of the two steps, so the next pass starts at its
                ' value line and reads that line as a code.
                Case Else : i -= 1
            End Select
        Next
        Pos = New List(Of Point2D)
        ' When the counts differ, a message box shows the raw text and Pos stays empty.
        If ListPX.Count = ListPY.Count Then
            For i As Integer = 0 To UBound(ListPX.ToArray())
                Dim Value As New Point2D
                Value.X = ListPX.Item(i)
                Value.Y = ListPY.Item(i)
                Pos.Add(Value)
            Next
        Else : MsgBox("DXFエラー" & vbNewLine & Var)
        End If
        Select Case EntType
            Case "LINE"
                ' The endpoint tags go through SetTag because a List element of a structure cannot
                ' be assigned field by field.
                Tag = "線 L=" & NumNC(Pos(0).Distance(Pos(1)))
                SetTag(Pos(0), Tag & " 端")
                SetTag(Pos(1), Tag & " 端")
            Case "ARC"
                Tag = "円弧 R=" & NumNC(Radius)
                SetTag(Pos(0), Tag & " 中心")
                Dim Gap As Double = EndAngle - StartAngle   '負の角度になっちゃう場合があり
                If Gap < 0 Then Gap += Math.PI
                ' A span at or above a full turn becomes a CIRCLE with zeroed angles and only the
                ' centre in Pos, though Tag keeps the arc label. Otherwise, for example with
                ' centre (0,0), R 2, start 0 and end 90, Pos becomes the centre, (2,0) and (0,2).
                If EqCheck(Math.PI * 2, Gap) OrElse (Gap > Math.PI * 2) Then
                    EntType = "CIRCLE"
                    StartAngle = 0
                    EndAngle = 0
                Else
                    ' EntType is still ARC here, so PosStart and PosEnd compute these points from
                    ' the angles.
                    Pos.Add(PosStart)
                    SetTag(Pos(Pos.Count - 1), Tag & " 端")
                    Pos.Add(PosEnd)
                    SetTag(Pos(Pos.Count - 1), Tag & " 端")
                End If
            Case "CIRCLE"
                Tag = "環 R=" & NumNC(Radius)
                SetTag(Pos(0), Tag & " 中心")
            Case "POINT"
                Tag = "点"
                SetTag(Pos(0), Tag)
            Case "LWPOLYLINE"
                Tag = "Polyline "
                For i As Integer = 0 To UBound(Pos.ToArray)
                    ' Vertices are numbered from 1, so three vertices are tagged Polyline 1/3 to
                    ' 3/3.
                    SetTag(Pos(i), Tag & (i + 1) & "/" & Pos.Count)
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Pos(i) is a List property, so VB passes it ByRef by copying it out and writing the changed
    ''' copy back through the setter; that write-back is what stores the tag.
    ''' </summary>
    Private Sub SetTag(ByRef VarPos As Point2D, ByVal VarTag As String)
        VarPos.Tag = VarTag
    End Sub
    ''' <summary>
    ''' The arc start is the centre plus Radius along StartAngle: centre (10,0), R 5 and StartAngle
    ''' π/2 give (10,5). ShiftPnt drops Tag and Layer, and other types return a default (0,0) point.
    ''' </summary>
    ReadOnly Property PosStart As Point2D
        Get
            Dim Ret As Point2D
            Select Case UCase(EntType)
                Case "LINE", "LWPOLYLINE"
                    Ret = Pos.Item(0)
                Case "ARC"
                    Dim AccX As Double = Math.Cos(StartAngle) * Radius
                    Dim AccY As Double = Math.Sin(StartAngle) * Radius
                    Ret = Pos.Item(0).ShiftPnt(AccX, AccY)
                Case Else
                    Return Nothing
            End Select
            Return Ret
        End Get
    End Property
    ReadOnly Property PosEnd As Point2D
        Get
            Select Case UCase(EntType)
                ' For a polyline this is the last vertex, so PosStart and PosEnd span the whole
                ' chain.
                Case "LINE", "LWPOLYLINE" : Return Pos.Item(Pos.Count - 1)
                Case "ARC"
                    Dim AccX As Double = Math.Cos(EndAngle) * Radius
                    Dim AccY As Double = Math.Sin(EndAngle) * Radius
                    Return Pos.Item(0).ShiftPnt(AccX, AccY)
                Case Else : Return Nothing
            End Select
        End Get
    End Property
    ReadOnly Property LineAng As Double     '線の傾き角度
        Get
            If UCase(EntType) <> "LINE" Then Return 0
            Dim AccX As Double = PosEnd.X - PosStart.X
            Dim AccY As Double = PosEnd.Y - PosStart.Y
            Return GetAng(AccX, AccY)
            '角度は求められるが当然求めた角度の正反対の逆向き線分もある
            '定規センターだとか中心線を探すなら使える。その他は直交するかいないかを調べるならいいか　平行もか？
        End Get
    End Property
    ReadOnly Property DeltaX As Double
        Get
            ' Circles and points hold one entry and report 0; arcs hold three and use their
            ' angle-derived ends.
            If Pos.Count <= 1 Then Return 0
            Return PosEnd.X - PosStart.X
        End Get
    End Property
    ReadOnly Property DeltaY As Double
        Get
            If Pos.Count <= 1 Then Return 0
            Return PosEnd.Y - PosStart.Y
        End Get
    End Property
    ReadOnly Property Slope As Double
        Get
            ' Nothing converts to 0 for a Double, so any type other than a line gives 0.
            If UCase(EntType) <> "LINE" Then Return Nothing
            ' A vertical line returns 0 instead of dividing by zero, the same value as a
            ' horizontal line, so 0 alone cannot tell them apart.
            If DeltaX = 0 Or DeltaY = 0 Then Return 0
            Return (PosEnd.Y - PosStart.Y) / (PosEnd.X - PosStart.X)
        End Get
    End Property
    ReadOnly Property Inf As String     '長さと外径など
        Get
            ' The first call stores the text in VarInf, and later calls return it even if the
            ' geometry has changed.
            If VarInf <> "" Then Return VarInf
            Select Case UCase(EntType)
                Case "LINE" : VarInf = "線 長さ=" & NumNC(Pos(0).Distance(Pos(1)))
                Case "ARC" : VarInf = "弧 半径=" & NumNC(Radius)
                Case "CIRCLE" : VarInf = "環 半径=" & NumNC(Radius)
                Case "LWPOLYLINE" : VarInf = "ポリライン 要素=" & Pos.Count.ToString
                Case Else : VarInf = "その他"
            End Select
            Return VarInf
        End Get
    End Property
    ReadOnly Property InfStartEnd As String
        Get
            '線の始点終点(編集・移動中用)
            Return NumNC(PosStart.X) & " , " & NumNC(PosStart.Y) & vbNewLine & NumNC(PosEnd.X) & " , " & NumNC(PosEnd.Y)
        End Get
    End Property
    Function CheckOnPnt(ByVal Var As Point2D) As Boolean     'スレに座標が乗っているか
        Select Case UCase(EntType)
            Case "LINE"
                ' A point lies on the segment when its distances to both ends add up to the
                ' length. With ends (0,0) and (10,0), the point (5,1) comes out about 0.198 over,
                ' so it counts only if ErrRng allows that.
                If Math.Abs(Pos(0).Distance(Var) + Pos(1).Distance(Var) - Pos(0).Distance(Pos(1))) <= ErrRng _
                    Then Return True
                ' These end checks accept points within ErrRng of an endpoint even when they lie
                ' beyond the segment.
                If Var.OnCheck(Pos(0)) Then Return True
                If Var.OnCheck(Pos(1)) Then Return True
            Case "ARC"
                '円弧は円と同じ判定の後に角度を調べる
                Dim CircleFlg As Boolean = True
                If Math.Abs(Pos(0).Distance(Var) - Radius) > ErrRng Then CircleFlg = False
                If CircleFlg Then
                    Dim ObjAng As Double = GetAng(Var.X - Pos(0).X, Var.Y - Pos(0).Y)
                    ' The strict comparisons leave the exact end angles out; Pos(1) and Pos(2),
                    ' the start and end that SetDxfEntStr added, are checked for them next.
                    If StartAngle < EndAngle Then
                        If ObjAng > StartAngle And ObjAng < EndAngle Then Return True
                    Else
                        ' A wrapped arc covers angles past StartAngle or before EndAngle, across
                        ' 0.
                        If ObjAng < EndAngle Or ObjAng > StartAngle Then Return True
                    End If
                    If Var.OnCheck(Pos(1)) Then Return True
                    If Var.OnCheck(Pos(2)) Then Return True
                End If
            Case "CIRCLE"
                If Math.Abs(Pos(0).Distance(Var) - Radius) <= ErrRng Then Return True
        End Select
        Return False
    End Function
    ''' <summary>
    ''' Atan2 returns -π to π; adding 2π and taking Mod maps the result into 0 up to just below 2π,
    ''' so (0,-1) gives 3π/2, the range the arc tests compare against.
    ''' </summary>
    Private Function GetAng(ByVal VarX As Double, ByVal VarY As Double) As Double     '角度を計算(ラジアン)
        Return (Math.Atan2(VarY, VarX) + Math.PI * 2) Mod (Math.PI * 2)
    End Function
End Structure
