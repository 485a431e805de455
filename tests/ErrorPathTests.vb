''' <summary>
''' The messages with which an extraction stops.
''' </summary>
Public Class ErrorPathTests

    Private Shared Function Says(ByVal Drawing As String, ByVal Setup As Action(Of Form_main)) As String
        ' No answers are passed, so the extraction runs until its first message.
        Cad.Extract(Drawing, Setup)
        ' Every message shown is joined, so Contains finds the expected one wherever it comes
        ' among them.
        Return String.Join(" / ", Ui.Shown)
    End Function

    ' A copy of drawing.dxf whose listing is Listing, written beside it as NAME.Extension.
    Private Shared Function DrawingWith(ByVal Name As String, ByVal Extension As String, ByVal Listing As String) As String
        ' This is the data folder beside the test assembly, the same folder Cad.Open points
        ' EXTRACT_DRAWING at.
        Dim Data As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Cad).Assembly.Location), "data")
        ' The copy overwrites, so a rerun does not fail on a file left by an earlier run.
        IO.File.Copy(IO.Path.Combine(Data, "drawing.dxf"), IO.Path.Combine(Data, Name & ".dxf"), True)
        IO.File.WriteAllText(IO.Path.Combine(Data, Name & Extension), Listing)
        Return Name
    End Function

    <Fact>
    Public Sub AutoCAD_not_running()
        Dim Stub As String = GetType(Stubs.AcadApplication).Assembly.Location
        IO.File.Move(Stub, Stub & ".off")
        Try
            Assert.Contains("AutoCADが起動していません", Says("drawing", Sub(F) F.Opt_Ext_Dim.Checked = True))
        Finally
            IO.File.Move(Stub & ".off", Stub)
        End Try
    End Sub

    <Fact>
    Public Sub No_drawing_open()
        Assert.Contains("図面が開かれていません", Says(Nothing, Sub(F) F.Opt_Ext_Dim.Checked = True))
    End Sub

    <Fact>
    Public Sub Nothing_picked_on_either_route()
        ' On the empty drawing EntityCount is 0, so SelectOnScreen gives Count 0 and SelectAtPoint
        ' gives Math.Min(1, 0) = 0. Each mode reports nothing picked whichever pick it uses.
        Assert.Contains("オブジェクトが選択してありません", Says("empty", Sub(F) F.Opt_Ext_Dim.Checked = True))
        Assert.Contains("オブジェクトが選択してありません", Says("empty", Sub(F)
                                                                          F.Opt_Ext_Aria.Checked = True
                                                                          F.Fra_AREA_circle.Checked = True
                                                                      End Sub))
        Assert.Contains("オブジェクトが選択してありません", Says("empty", Sub(F) F.Opt_Ext_Zu.Checked = True))
    End Sub

    <Fact>
    Public Sub No_item_ticked_for_the_mode()
        ' Defaults unticks every item, so choosing a mode alone leaves nothing to extract. Each
        ' mode's message names its own kind.
        Assert.Contains("文字の抽出項目が選択されてません", Says("drawing", Sub(F) F.Opt_Ext_Text.Checked = True))
        Assert.Contains("長さの抽出項目が選択されてません", Says("drawing", Sub(F) F.Opt_Ext_length.Checked = True))
        Assert.Contains("座標の抽出項目が選択されてません", Says("drawing", Sub(F) F.Opt_Ext_XYZ.Checked = True))
        Assert.Contains("面積の抽出項目が選択されてません", Says("drawing", Sub(F) F.Opt_Ext_Aria.Checked = True))
    End Sub

    <Fact>
    Public Sub Inside_calculation_is_not_offered_for_lengths()
        ' With a length item ticked, this refusal comes from Chk_Ext_inside and not from a missing
        ' item.
        Assert.Contains("現在は選択頂いた機能は使用できません", Says("drawing", Sub(F)
                                                                            F.Opt_Ext_length.Checked = True
                                                                            F.Chk_leng_line.Checked = True
                                                                            F.Chk_Ext_inside.Checked = True
                                                                        End Sub))
    End Sub

    <Fact>
    Public Sub A_listing_longer_than_the_text_window_is_too_many_objects()
        Dim Line As String = IO.File.ReadAllLines(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Cad).Assembly.Location), "data", "drawing.list.txt"))(0)
        Dim Drawing As String = DrawingWith("long", ".list.txt", String.Join(vbCrLf, Enumerable.Repeat(Line, 1000)))
        ' Says returns only the messages, so Setup hands the form out for the row check.
        Dim Form As Form_main = Nothing
        Assert.Contains("選択したオブジェクトが多すぎます", Says(Drawing, Sub(F)
                                                                       Form = F
                                                                       F.Opt_Ext_length.Checked = True
                                                                       F.Chk_leng_line.Checked = True
                                                                   End Sub))
        ' A stopped extraction must write no rows.
        Assert.Empty(Cad.Rows(Form))
    End Sub

    <Fact>
    Public Sub A_centroid_pick_that_is_not_a_region()
        ' The listing's header names a solid, so the centroid pick is refused. Defaults chooses
        ' regions first, then Opt_Pline switches to closed polylines, each with its own message.
        Dim Drawing As String = DrawingWith("solid", ".massprop.txt", "----------------   ソリッド   ----------------" & vbCrLf & "質量:  1000.0000")
        Assert.Contains("「リージョン」ではありません", Says(Drawing, Sub(F) F.Opt_Ext_Zu.Checked = True))
        Assert.Contains("「閉じたポリライン」ではありません", Says(Drawing, Sub(F)
                                                                          F.Opt_Ext_Zu.Checked = True
                                                                          F.Opt_Pline.Checked = True
                                                                      End Sub))
    End Sub

End Class
