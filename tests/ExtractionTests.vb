<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each extraction mode through ファイル > 図形を選択 on tests/data/drawing.dxf and its listings.
''' </summary>
Public Class ExtractionTests

    <Fact>
    Public Sub Text_of_every_kind_goes_down_with_format_codes_stripped()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F)
                                                          F.Opt_Ext_Text.Checked = True
                                                          ' Every text item is ticked, so every kind of text
                                                          ' in the drawing gives a row.
                                                          FormSet.Chk_Text_All()
                                                      End Sub)
        ' There is one row per text, down the grid in drawing order. Compared with the mixed-text
        ' test, {\W0.8;面積}\P%%C100 becomes {面積}|φ100: the width code is removed, \P starts a new
        ' cell and %%C becomes φ.
        Assert.Equal({"地番 1-2", "{面積}|φ100", "ブロック文字", "寸法 150", "A-01", "品名|数量", "杭|4", "引出線 A"}, Cad.Rows(Form))
        ' A block reference without attributes, before an old-style polyline, gives no row.
        Dim Data As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Cad).Assembly.Location), "data")
        Dim Lines As List(Of String) = IO.File.ReadAllLines(IO.Path.Combine(Data, "drawing.dxf")).ToList()
        ' IndexOf - 1 is the "  0" line before POLYLINE, so the five code/value pairs go in whole
        ' and every code stays paired with its value.
        Lines.InsertRange(Lines.IndexOf("POLYLINE") - 1, {"  0", "INSERT", "  2", "BLK", " 10", "0.0", " 20", "0.0", " 30", "0.0"})
        ' The final CRLF ends the last value line as the other lines are ended.
        IO.File.WriteAllText(IO.Path.Combine(Data, "plain_insert.dxf"), String.Join(vbCrLf, Lines) & vbCrLf)
        Form = Cad.Extract("plain_insert", Sub(F)
                                               F.Opt_Ext_Text.Checked = True
                                               ' Only this item is ticked, so "A-01" is the first
                                               ' text. Any row made from the bare INSERT would come
                                               ' before it.
                                               F.Chk_Form_atai.Checked = True
                                           End Sub)
        Assert.Equal("A-01", Form.DataGridView1(0, 0).Value)
    End Sub

    <Fact>
    Public Sub Mixed_text_keeps_its_codes_and_goes_across()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F)
                                                          F.Opt_Ext_Text.Checked = True
                                                          F.Chk_Form_Text.Checked = True
                                                          F.Chk_Form_MText.Checked = True
                                                          F.Chk_mixtext.Checked = True
                                                          F.Opt_Ext_Col.Checked = True
                                                      End Sub)
        ' With mixed text and across, the text and the multiline text share one row, and the
        ' multiline text keeps its codes as written.
        Assert.Equal({"地番 1-2|{\W0.8;面積}\P%%C100"}, Cad.Rows(Form))
    End Sub

    <Fact>
    Public Sub Lengths_of_every_kind_come_from_the_listing()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F)
                                                          F.Opt_Ext_length.Checked = True
                                                          FormSet.Chk_Leng_All()
                                                      End Sub)
        ' The values are copied from the listing with its four decimals. The first is the line
        ' from (0,0,0) to (100,50,0): √(100² + 50²) = 111.8034.
        Assert.Equal({"111.8034", "200.0000", "5.1962", "31.4159", "15.7080", "48.4422", "123.4567", "40.0000"}, Cad.Rows(Form))
    End Sub

    <Fact>
    Public Sub Coordinates_of_every_kind_are_joined_or_split()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F)
                                                          F.Opt_Ext_XYZ.Checked = True
                                                          FormSet.Chk_XYZ_All()
                                                      End Sub)
        ' When joined, each point's coordinates are separated by commas and points by "|". The
        ' second row, a 2D polyline, has two values per point.
        Assert.Equal({"0.0,0.0,0.0|100.0,50.0,0.0", "0.0,0.0|100.0,0.0|100.0,100.0", "1.0,2.0,3.0|4.0,5.0,6.0",
                      "7.0,8.0,9.0", "10.0,20.0,0.0", "30.0,40.0,0.0", "200.0,300.0,0.0", "50.0,60.0,0.0"}, Cad.Rows(Form))
        Form = Cad.Extract("drawing", Sub(F)
                                          F.Opt_Ext_XYZ.Checked = True
                                          F.Chk_XYZ_Line.Checked = True
                                          F.Chk_Ext_ketu.Checked = False
                                      End Sub)
        ' With Chk_Ext_ketu off, every coordinate takes its own cell, so the line's two points
        ' fill six cells.
        Assert.Equal({"0.0|0.0|0.0|100.0|50.0|0.0"}, Cad.Rows(Form))
    End Sub

    <Fact>
    Public Sub Coordinates_in_the_current_UCS_come_from_the_listing()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F)
                                                          F.Opt_Ext_XYZ.Checked = True
                                                          F.Chk_Ext_UCS.Checked = True
                                                          FormSet.Chk_XYZ_All()
                                                      End Sub)
        ' In the UCS the values come from the listing with four decimals, not from the drawing
        ' file, and the 2D polyline gains a Z.
        Assert.Equal({"0.0000,0.0000,0.0000|100.0000,50.0000,0.0000", "0.0000,0.0000,0.0000|100.0000,0.0000,0.0000|100.0000,100.0000,0.0000",
                      "1.0000,2.0000,3.0000|4.0000,5.0000,6.0000", "7.0000,8.0000,9.0000", "10.0000,20.0000,0.0000",
                      "30.0000,40.0000,0.0000", "200.0000,300.0000,0.0000", "50.0000,60.0000,0.0000"}, Cad.Rows(Form))
    End Sub

    <Fact>
    Public Sub Areas_of_every_kind_come_from_the_listing()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F)
                                                          F.Opt_Ext_Aria.Checked = True
                                                          FormSet.Chk_Aria_All()
                                                      End Sub)
        ' Five area items give five rows. One of them is 0.0000 and still gets its row.
        Assert.Equal({"5000.0000", "0.0000", "100.0000", "78.5398", "157.0796"}, Cad.Rows(Form))
    End Sub

    <Fact>
    Public Sub Dimensions_give_the_displayed_text_or_the_measured_value_and_override()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F) F.Opt_Ext_Dim.Checked = True)
        ' By default the dimension gives the text it displays.
        Assert.Equal({"寸法 150"}, Cad.Rows(Form))
        Form = Cad.Extract("drawing", Sub(F)
                                          F.Opt_Ext_Dim.Checked = True
                                          F.Chk_Dim_Mea.Checked = True
                                      End Sub)
        ' With Chk_Dim_Mea on, the measured value and the override text go in adjacent cells.
        Assert.Equal({"150.0|<>m"}, Cad.Rows(Form))
    End Sub

    <Fact>
    Public Sub Centroids_of_regions_are_listed_and_drawn()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F)
                                                          F.Opt_Ext_Zu.Checked = True
                                                          F.Chk_Zu_Draw.Checked = True
                                                          ' These two settings decide the radius that the
                                                          ' circle command is sent, 10 here.
                                                          F.Cmb_MCD.Text = "2.0"
                                                          F.Cmb_Scale.Text = "10"
                                                      End Sub)
        Assert.Equal({"5.0000,5.0000", "20.5000,-3.2500"}, Cad.Rows(Form))
        Extract_3.GetAuto.GetTextHist()
        ' Reverse, Take(6), Reverse keeps the last six lines in their order: two circle commands,
        ' each followed by its centre and radius answers.
        Dim Circles As String = String.Join("/", Extract_3.GetAuto.TextHist.Split({vbCrLf}, StringSplitOptions.None).Reverse().Take(6).Reverse())
        Assert.Equal("コマンド: _circle/5.0000,5.0000/10/コマンド: _circle/20.5000,-3.2500/10", Circles)
    End Sub

    <Fact>
    Public Sub Centroids_of_closed_polylines_go_in_separate_cells()
        Dim Form As Form_main = Cad.Extract("drawing", Sub(F)
                                                          F.Opt_Ext_Zu.Checked = True
                                                          F.Opt_Pline.Checked = True
                                                          ' Opt_Pline takes closed polylines. With
                                                          ' Chk_Ext_Zuketu off, X and Y go in separate cells.
                                                          F.Chk_Ext_Zuketu.Checked = False
                                                      End Sub)
        ' The same massprop listing is read, so the centroids match those of the region test.
        Assert.Equal({"5.0000|5.0000", "20.5000|-3.2500"}, Cad.Rows(Form))
    End Sub

End Class
