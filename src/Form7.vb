' Searches a place-name web service, lists the hits in DataGridView1, and sends a chosen hit to
' the map view held by Form1 as a one-placemark KML file. Load builds the seven-column TabLonLa
' table and fills it and ComboBox1 from adjustcoord.txt. When a hit is flown to, AdjustCity picks
' the nearest table row within one degree, and that row's adjusted values are added to the hit's
' coordinates; with no such row a fixed formula is used instead. Button1_Click stores the first
' page's URL and the page count in urlString, urlNow and urlCount, and NextPrePage must run after
' it because it rewrites that URL's page number. Closing by the user only hides the form, so this
' state lasts between showings.
Imports System.Math

Public Class Form7

    'Form4中的变量
    Public TabLonLa As New DataTable

    ''' <summary>
    ''' The column fields keep the columns Form7_Load adds, in the order level, city, longitude,
    ''' latitude, adjlongitude, adjlatitude, number; LoadAdjustCoord writes Item(0) to Item(6) and
    ''' AdjustCity reads row(0) to row(6) by that same position.
    ''' </summary>
    Public TabLevel As DataColumn           '定义一个数据列，用于保存全国校准点等级值
    Public TabCity As DataColumn            '定义一个数据列，用于保存校准点的地名
    Public TabLongitude As DataColumn        '定义一个数据列，用于保存原地图经度
    Public TabLatitude As DataColumn      '定义一个数据列，用于保存原地图纬度
    Public TabAdjLon As DataColumn        '定义一个数据列，用于保存修正后的经度
    Public TabAdjla As DataColumn      '定义一个数据列，用于保存修正后的纬度
    Public TabNumber As DataColumn       '定义一个数据列，用于保存中国地图留白的序号

    ''' <summary>
    ''' Counts the rows LoadAdjustCoord has added; since the table starts empty, it is also the
    ''' index of the next row, and Button2_Click skips calibration while it is 0.
    ''' </summary>
    Public TabCount As Integer = 0 'TabLonLa列表中数据的条数
    ''' <summary>
    ''' Set by AdjustCity from the nearest calibration row, or to zero when none is near;
    ''' Button2_Click adds these to the hit's coordinates.
    ''' </summary>
    Public AdjustLon As Decimal = 0  '矫正经度
    Public AdjustLa As Decimal = 0   '矫正纬度

    ''' <summary>
    ''' Holds the URL of the page now shown, empty when there is no search, which NextPrePage treats
    ''' as "search first".
    ''' </summary>
    Public urlString As String = ""  '搜索地名的网址
    ''' <summary>
    ''' Page count is the hit total divided by ten, rounded up, as computed in Button1_Click;
    ''' NextPrePage stops moving forward at this page.
    ''' </summary>
    Public urlCount As Integer = 0   '搜索到的地标总页数
    Public urlNow As Integer = 0     '当前所在搜索地标的页数
    ''' <summary>
    ''' Written into the KML style as the placemark icon in Button2_Click.
    ''' </summary>
    Public urlIcon As String = "http://maps.google.com/mapfiles/kml/pal5/icon11.png" '地标图标图片

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        '按地名搜索地标
        Dim myByte() As Byte '新建一个位元数组
        Dim myTxtEncoding As Text.Encoding '将输入文字转换为指定代码页，存为词汇串
        Dim bytesCount As Integer '位元数组中位置
        Dim namePostion, creatName, tmpStr As String  '使用Infostring时循环累加寻找位置
        Dim countPosition, countPositionEnd As Integer '循环累加寻找位置
        Dim countCity As String
        Dim urlCreat As String '创建搜索地标的字节流
        Dim myHttpWebRequest As Net.HttpWebRequest '定义Web请求
        Dim myHttpWebResponse As Net.HttpWebResponse '定义Web回应
        Dim infostring() As String '保存源代码
        Dim streamRead As IO.StreamReader '定义读数据流
        Dim streamStop As IO.Stream '停止数据流
        Dim allString As String

        Dim infoCount As Integer '循环计数器

        Dim nowCount As Integer '循环计数器

        ' Trim makes an all-space entry count as empty, so no request is sent.
        If Trim(TextBox1.Text) = "" Then
            '没有输入地名
            ToolStripStatusLabel1.Text = "请输入要搜索的地名"
        Else
            ToolStripStatusLabel1.Text = "正在搜索中..."
            ' The query bytes and the reply text are both handled as GB2312, so characters outside
            ' that code page cannot be searched.
            myTxtEncoding = System.Text.Encoding.GetEncoding("gb2312")
            ' Converts the text to simplified characters under locale &H804 before encoding, so a
            ' name typed in traditional form is sent in simplified form.
            creatName = StrConv(TextBox1.Text, VbStrConv.SimplifiedChinese, &H804)
            myByte = myTxtEncoding.GetBytes(creatName)
            bytesCount = 0
            urlCreat = "http://www.51ditu.com/maps?c=%C8%AB%B9%FA&p=&wd="
            ' Each byte is appended as "%" plus its hex value, e.g. byte 214 becomes "%D6".
            For bytesCount = 0 To myByte.GetUpperBound(0)
                urlCreat = urlCreat & "%" & Hex(myByte(bytesCount))
            Next
            ' cp=1 asks for the first page; NextPrePage later swaps this cp value to change pages.
            urlCreat = urlCreat & "&cp=1&rad=5000"
            urlString = urlCreat
            allString = ""
            myHttpWebRequest = Net.WebRequest.Create(urlCreat)
            myHttpWebRequest.UserAgent = "Mozilla/4.0 (compatible; MSIE 6.0; Windows NT 5.1; .NET CLR 2.0.50727; Maxthon 2.0)"
            Try
                myHttpWebResponse = myHttpWebRequest.GetResponse
                Application.DoEvents()
                myHttpWebResponse = myHttpWebRequest.GetResponse
                streamStop = myHttpWebResponse.GetResponseStream
                streamRead = New IO.StreamReader(streamStop, System.Text.Encoding.GetEncoding("gb2312"))
                allString = streamRead.ReadToEnd()
                myHttpWebResponse.Close()
            Catch ex As Net.WebException
                ToolStripStatusLabel1.Text = "无法连接网络，请稍候再试"
                Exit Sub
            End Try

            ' InStr returns 0 when the marker is missing, and the marker is 9 characters long, so
            ' a miss leaves countPosition at 9; that is why the test below uses < 10.
            countPosition = InStr(allString, "共查找到<font") + Len("共查找到<font")
            countCity = Mid(allString, countPosition, 100)
            If countPosition < 10 Then
                '没有搜索到
                ToolStripStatusLabel1.Text = "未搜索到""" & Trim(TextBox1.Text) & """"
                urlString = ""
            Else
                ' The hit total is read as the text between the first ">" and the next "<" in the
                ' 100 characters after the marker.
                countPosition = InStr(countCity, ">")
                countPositionEnd = InStr(countCity, "<")
                countCity = Mid(countCity, countPosition + 1, countPositionEnd - countPosition - 1)
                urlNow = 1
                urlCount = countCity
                ' Rounds the hit total up to whole pages, e.g. 23 hits give Int(2.3) + 1 = 3
                ' pages, while 20 hits give exactly 2.
                If (Int(urlCount / 10) * 10 = urlCount) Then
                    urlCount = Int(urlCount / 10)
                Else
                    urlCount = Int(urlCount / 10) + 1
                End If
                Label2.Text = urlNow & "/" & urlCount
                ToolStripStatusLabel1.Text = "合计找到地名数量：" & countCity


                DataGridView1.Rows.Clear() '清除表中所有行

                ' Right keeps the text from character countPosition + 1 on, so a "</script>" found
                ' at p in it starts at countPosition + p, and the Mid of length p stops just
                ' before it.
                countPosition = InStr(allString, "infos.push")
                countPositionEnd = InStr(Microsoft.VisualBasic.Right(allString, allString.Length - countPosition), "</script>")
                allString = Mid(allString, countPosition, countPositionEnd)
                ' Quotes are stripped before the split on ";", so each record's values come out
                ' bare, and each record then holds one "infos.push" call.
                allString = Replace(allString, """", "")
                infostring = Split(allString, ";")
                infoCount = infostring.GetUpperBound(0)
                tmpStr = ""
                namePostion = ""
                nowCount = 0
                For bytesCount = 0 To infoCount
                    tmpStr = Trim(infostring(bytesCount))
                    If InStr(tmpStr, "infos.push") > 0 Then
                        ' The grid was cleared above, so the row just added is at index nowCount,
                        ' which counts only the matching records.
                        DataGridView1.Rows.Add()

                        'city
                        countPosition = Len(tmpStr) - InStr(tmpStr, "city:") - Len("city:") + 1
                        namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                        DataGridView1.Rows(nowCount).Cells(0).Value = Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)

                        'name
                        countPosition = Len(tmpStr) - InStr(tmpStr, "n:") - Len("n:") + 1
                        namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                        DataGridView1.Rows(nowCount).Cells(1).Value = Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)

                        'lng
                        countPosition = Len(tmpStr) - InStr(tmpStr, "lng:") - Len("lng:") + 1
                        namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                        ' The longitude is sent as an integer scaled by 100000, e.g. 11639750
                        ' becomes 116.3975.
                        DataGridView1.Rows(nowCount).Cells(2).Value = Int(Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)) / 100000

                        'lat
                        countPosition = Len(tmpStr) - InStr(tmpStr, "lat:") - Len("lat:") + 1
                        namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                        DataGridView1.Rows(nowCount).Cells(3).Value = Int(Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)) / 100000

                        'address
                        countPosition = Len(tmpStr) - InStr(tmpStr, "address:") - Len("address:") + 1
                        namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                        DataGridView1.Rows(nowCount).Cells(4).Value = Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)

                        nowCount = nowCount + 1
                    End If
                Next
            End If
        End If

    End Sub

    Private Function LoadAdjustCoord() As Integer
        '读取"adjustcoord.txt"中的地图额外校准点数据，存入数据表
        '成功返回1，没有数据返回-1
        Dim adjStreamRead As IO.StreamReader
        Dim tmpStr As String
        Dim tmpStr2 As String

        ' The file is read from Form1.startpath; without it the table stays empty, TabCount stays
        ' 0 and -1 is returned, which Form7_Load ignores.
        If My.Computer.FileSystem.FileExists(Form1.startpath + "\adjustcoord.txt") Then
            adjStreamRead = New IO.StreamReader(Form1.startpath + "\adjustcoord.txt")
            tmpStr = ""
            ' BeginUpdate and EndUpdate hold back ComboBox1 repainting while one item per line is
            ' added.
            ComboBox1.BeginUpdate()
            Do While Not adjStreamRead.EndOfStream
                tmpStr = adjStreamRead.ReadLine
                ' Lines without a comma are skipped and add no row, so TabCount and the ComboBox
                ' indexes stay in step with the table rows.
                If InStr(tmpStr, ",") > 0 Then

                    TabLonLa.Rows.Add() '添加一行
                    tmpStr2 = datainstring(tmpStr, ",", 1)
                    ' A non-numeric field is stored as 0 rather than rejecting the line, so a bad
                    ' line still takes a table row.
                    If Not IsNumeric(tmpStr2) Then tmpStr2 = 0
                    TabLonLa.Rows(TabCount).Item(0) = tmpStr2 'level

                    tmpStr2 = datainstring(tmpStr, ",", 2)
                    If tmpStr2 = "" Then tmpStr2 = "未知地点"
                    TabLonLa.Rows(TabCount).Item(1) = tmpStr2 'city

                    ' The item text is "city,row index"; AdjustCity later matches field 2 of this
                    ' text against the table's number column.
                    ComboBox1.Items.Add(tmpStr2 & "," & TabCount)

                    tmpStr2 = datainstring(tmpStr, ",", 3)
                    If Not IsNumeric(tmpStr2) Then tmpStr2 = 0
                    TabLonLa.Rows(TabCount).Item(2) = tmpStr2 'longitude

                    tmpStr2 = datainstring(tmpStr, ",", 4)
                    If Not IsNumeric(tmpStr2) Then tmpStr2 = 0
                    TabLonLa.Rows(TabCount).Item(3) = tmpStr2 'latitude

                    tmpStr2 = datainstring(tmpStr, ",", 5)
                    If Not IsNumeric(tmpStr2) Then tmpStr2 = 0
                    TabLonLa.Rows(TabCount).Item(4) = tmpStr2 'adjlongitude

                    tmpStr2 = datainstring(tmpStr, ",", 6)
                    If Not IsNumeric(tmpStr2) Then tmpStr2 = 0
                    TabLonLa.Rows(TabCount).Item(5) = tmpStr2 'adjlatitude

                    '增加一条"number"值用于表格中滚动条显示
                    TabLonLa.Rows(TabCount).Item(6) = TabCount  'number

                    TabCount = TabCount + 1
                End If

            Loop

            adjStreamRead.Close()

            ' Preselects the first calibration point when any were loaded.
            If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedItem = ComboBox1.Items.Item(0)
            ComboBox1.EndUpdate()

            Return 1
        Else
            Return -1
        End If

    End Function

    Function datainstring(ByVal a As String, ByVal b As String, ByVal n As Integer) As String
        '在一个用固定符号隔开的数据组成的字符串中找到指定序号的数据。
        '例如："5,150,400,500,230,120"，其中用","做隔符所隔开的值。
        '找到序号为3的数，则返回指定值"400"。
        '变量b指定隔符符号

        If a = "" Or n <= 0 Then
            datainstring = ""
            Exit Function
        End If

        If b = "" Then b = ","

        Dim m1, m2, m3 As Integer
        ' A trailing separator is appended so the last field also ends in one. For "5,150,400" and
        ' n = 3, the field starts are 1, 3 and 7, and the separators are at 2, 6 and 10, so Mid(a,
        ' 7, 3) gives "400".
        a = a & b
        m2 = 0
        m3 = Len(b)
        Dim i As Integer
        For i = 1 To n
            If i = 1 Then
                m1 = 1
            Else
                m1 = m2 + m3
            End If
            m2 = InStr(m1, a, b)
            ' Asking for more fields than exist finds no separator and returns "".
            If m2 <= 0 Then
                datainstring = ""
                Exit Function
            End If
        Next

        datainstring = Trim(Mid(a, m1, m2 - m1))

    End Function

    ''' <summary>
    ''' This looks at calibration points within ±1 degree of the given point and keeps the nearest
    ''' one by Point2Distance. Its fields 5 and 6 go into AdjustLon/AdjustLa, and ComboBox1 is moved
    ''' to that point.
    ''' </summary>
    Private Function AdjustCity(ByVal flon As Decimal, ByVal fla As Decimal) As Integer
        '将地名搜索器定位到附近的校准点
        '输入原始地图坐标
        '成功返回校准点条目号，失败返回-1
        Dim Lon1, La1 As Decimal
        Dim Lon2, La2 As Decimal
        ' Builds a two-degree box centred on the point, e.g. 116.4, 39.9 gives longitude 115.4 to
        ' 117.4 and latitude 38.9 to 40.9; La1 is the top edge and La2 the bottom.
        Lon1 = flon - 1
        La1 = fla + 1
        Lon2 = flon + 1
        La2 = fla - 1

        Dim row As DataRow
        Dim rowString, cityCode As String
        Dim tmpCombox As New ComboBox
        For Each row In TabLonLa.Rows
            ' DoEvents runs once per table row, letting the window repaint during a long scan.
            Application.DoEvents()
            If row(2) >= Lon1 And row(2) <= Lon2 And row(3) >= La2 And row(3) <= La1 Then
                ' Rows in the box are flattened to comma strings in column order, so datainstring
                ' fields 3 and 4 are the stored longitude and latitude, 5 and 6 the adjusted
                ' values, and 7 the number.
                rowString = row(0) & "," & row(1) & "," & row(2) & "," & row(3) & "," & row(4) & "," & row(5) & "," & row(6)
                tmpCombox.Items.Add(rowString)

            End If
        Next

        If tmpCombox.Items.Count <= 0 Then
            '没有找到校准点
            AdjustLon = "0.000000"
            AdjustLa = "0.000000"
            ComboBox1.Text = "无校准点"
            Return -1
        End If
        ' Starts at 9999000 metres so that the first candidate within the box replaces it; a
        ' strict < keeps the earlier row on a tie.
        Dim mindistance As Integer = 9999000
        Dim tmpdistance As Integer = 0
        Dim tmpcity As String = ""
        Dim i As Integer = 0

        For i = 0 To tmpCombox.Items.Count - 1

            tmpdistance = Point2Distance(flon, fla, datainstring(tmpCombox.Items(i).ToString, ",", 3), datainstring(tmpCombox.Items(i).ToString, ",", 4))

            If tmpdistance < mindistance Then
                mindistance = tmpdistance
                tmpcity = tmpCombox.Items(i).ToString
            End If
        Next

        AdjustLon = datainstring(tmpcity, ",", 5)
        AdjustLa = datainstring(tmpcity, ",", 6)

        ' The number field equals the index that LoadAdjustCoord put after the comma in each
        ' ComboBox1 item, so comparing field 2 of each item finds the matching entry and the loop
        ' exits with i pointing at it.
        cityCode = datainstring(tmpcity, ",", 7)
        For i = 0 To ComboBox1.Items.Count - 1
            If InStr(ComboBox1.Items(i).ToString, cityCode) > 0 Then
                If datainstring(ComboBox1.Items(i).ToString, ",", 2) = cityCode Then Exit For
            End If
        Next
        ComboBox1.SelectedItem = ComboBox1.Items(i)
        ComboBox1.Text = ComboBox1.SelectedItem.ToString

        Return 1
    End Function

    Private Function Point2Distance(ByVal jd1 As Decimal, ByVal wd1 As Decimal, ByVal jd2 As Decimal, ByVal wd2 As Decimal) As Integer
        '已知两个地标的经纬度，求它们之间的直线距离
        '数据类型：十进制Decimal
        '返回值类型：Integer，如果返回-1说明输入的点经纬度有问题
        Dim r As Decimal
        Dim f As Decimal
        ' Any coordinate outside ±180 longitude or ±90 latitude gives -1 at once.
        If jd1 > 180 Or jd1 < -180 Or wd1 > 90 Or wd1 < -90 Or jd2 > 180 Or jd2 < -180 Or wd2 > 90 Or wd2 < -90 Then
            Point2Distance = -1
            Exit Function
        End If
        ' Identical points short-circuit to 0.
        If jd1 = jd2 And wd1 = wd2 Then
            Point2Distance = 0
            Exit Function
        End If

        '先求出两点连线的夹角值，再求出距离
        f = PI
        r = (jd1 - jd2) * f / 180
        ' Spherical law of cosines: r becomes the cosine of the central angle. For two points on
        ' the equator 1 degree apart, r = cos(1°), Acos gives about 0.017453 radians, and times
        ' 6378137 that is about 111319 metres.
        r = Sin(wd1 * f / 180) * Sin(wd2 * f / 180) + Cos(wd1 * f / 180) * Cos(wd2 * f / 180) * Cos(r)
        ' Acos is defined only on -1 to 1, so values pushed past that range by rounding return -1.
        If r > 1 Or r < -1 Then
            Point2Distance = -1
            Exit Function
        End If
        f = Acos(r) * 6378137.0 '采用WGS84地球椭球（正球体）半径值

        ' The metre distance is rounded to a whole Integer.
        Point2Distance = CType(f, Integer)

    End Function

    Private Sub Form7_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Form4_Load中的代码
        Dim tmpcolumnString As Type = System.Type.GetType("System.String") '定义一个类型，用于说明数据类型
        Dim tmpcolumnInt As Type = System.Type.GetType("System.Int32") '定义一个类型，用于说明数据类型
        Dim tmpcolumnDecimal As Type = System.Type.GetType("System.Decimal") '定义一个类型，用于说明数据类型

        ' Each Columns.Add returns the new column, which is kept in the matching field; the
        ' columns must exist before LoadAdjustCoord fills rows by position.
        TabLevel = TabLonLa.Columns.Add("level", tmpcolumnInt) '定义一个数据列，用于保存地图校准点等级值
        TabCity = TabLonLa.Columns.Add("city", tmpcolumnString) '定义一个数据列，用于保存校准点的地名
        TabLongitude = TabLonLa.Columns.Add("longitude", tmpcolumnDecimal) '定义一个数据列，用于保存原地图经度
        TabLatitude = TabLonLa.Columns.Add("latitude", tmpcolumnDecimal) '定义一个数据列，用于保存原地图纬度
        TabAdjLon = TabLonLa.Columns.Add("adjlongitude", tmpcolumnDecimal) '定义一个数据列，用于保存修正后的经度
        TabAdjla = TabLonLa.Columns.Add("adjlatitude", tmpcolumnDecimal) '定义一个数据列，用于保存修正后的纬度
        TabNumber = TabLonLa.Columns.Add("number", tmpcolumnInt) '定义一个数据列，用于保存中国地图留白的序号

        '读取adjustcoord.txt中的地图额外校准点数据，存入数据表
        LoadAdjustCoord()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        '飞到所选的地标
        If DataGridView1.Rows.Count <= 0 Then
            ToolStripStatusLabel1.Text = "请先进行地名搜索"
            Exit Sub
        End If
        ' The hit used is the row of the first selected cell, not necessarily the current row.
        Dim nowIndex As Integer = DataGridView1.SelectedCells(0).RowIndex

        '校准经纬度
        If TabCount > 0 Then
            AdjustCity(DataGridView1.Rows(nowIndex).Cells(2).Value, DataGridView1.Rows(nowIndex).Cells(3).Value)
        End If

        If ComboBox1.Text = "无校准点" Then
            ' Fallback when no calibration point is near. At longitude 117, Cos(0) = 1, so the
            ' shift is -0.1 + 0.094 = -0.006; at latitude 46 the latitude shift is -0.0004 × 10 =
            ' -0.004, and at 36 it is zero.
            Form1.khv.FocusPointLongitude = DataGridView1.Rows(nowIndex).Cells(2).Value - Cos((DataGridView1.Rows(nowIndex).Cells(2).Value - 117) * 3.1415926535897911 / 180) / 10 + (0.094)
            Form1.khv.FocusPointLatitude = DataGridView1.Rows(nowIndex).Cells(3).Value - (0.0004) * (DataGridView1.Rows(nowIndex).Cells(3).Value - 36)
        Else
            ' AdjustLon and AdjustLa are the adjusted values of the nearest calibration point, set
            ' by AdjustCity, and they are added here as offsets.
            Form1.khv.FocusPointLongitude = DataGridView1.Rows(nowIndex).Cells(2).Value + AdjustLon
            Form1.khv.FocusPointLatitude = DataGridView1.Rows(nowIndex).Cells(3).Value + AdjustLa
        End If

        Dim filestring As String
        ' Lines end with Chr(13) only. The Document name GEtSearchPlace is the name Button5_Click
        ' looks for when hiding results.
        filestring = "<?xml version=""1.0"" encoding=""UTF-8""?>" & Chr(13)
        filestring = filestring & "<kml xmlns=""http://earth.google.com/kml/2.1"">" & Chr(13)
        filestring = filestring & "<Document>" & Chr(13)
        filestring = filestring & "   <name>GEtSearchPlace</name>" & Chr(13)
        filestring = filestring & "   <open>1</open>" & Chr(13)
        filestring = filestring & "   <Style id=""point_n"">" & Chr(13)
        filestring = filestring & "      <IconStyle>" & Chr(13)
        filestring = filestring & "        <Icon>" & Chr(13)
        filestring = filestring & "           <href>" & urlIcon & "</href>" & Chr(13)
        filestring = filestring & "         </Icon>" & Chr(13)
        filestring = filestring & "      </IconStyle>" & Chr(13)
        filestring = filestring & "      <LabelStyle>" & Chr(13)
        filestring = filestring & "         <color>ffe3ca83</color>" & Chr(13)
        filestring = filestring & "         <scale>1</scale>" & Chr(13)
        filestring = filestring & "      </LabelStyle>" & Chr(13)
        filestring = filestring & "   </Style>" & Chr(13)
        filestring = filestring & "   <Placemark>" & Chr(13)
        ' Name and snippet are escaped for XML; the description values sit inside CDATA and are
        ' added as they are.
        filestring = filestring & "      <name>" & System.Security.SecurityElement.Escape(DataGridView1.Rows(nowIndex).Cells(1).Value) & "</name>" & Chr(13)
        filestring = filestring & "      <Snippet>" & System.Security.SecurityElement.Escape(DataGridView1.Rows(nowIndex).Cells(0).Value & "/" & DataGridView1.Rows(nowIndex).Cells(4).Value) & "</Snippet>" & Chr(13)
        filestring = filestring & "      <styleUrl>#point_n</styleUrl>" & Chr(13)
        filestring = filestring & "      <description><![CDATA[" & Chr(13)
        filestring = filestring & "         <table>" & Chr(13)
        filestring = filestring & "            <tr><td>城市：" & DataGridView1.Rows(nowIndex).Cells(0).Value & "</td></tr>" & Chr(13)
        filestring = filestring & "            <tr><td>地名：" & DataGridView1.Rows(nowIndex).Cells(1).Value & "</td></tr>" & Chr(13)
        ' "###0.000000" fixes six decimals, e.g. 116.3975 is written as 116.397500.
        filestring = filestring & "            <tr><td>经度：" & Format(Form1.khv.FocusPointLongitude, "###0.000000") & "</td></tr>" & Chr(13)
        filestring = filestring & "            <tr><td>纬度：" & Format(Form1.khv.FocusPointLatitude, "###0.000000") & "</td></tr>" & Chr(13)
        filestring = filestring & "            <tr><td>地址：" & DataGridView1.Rows(nowIndex).Cells(4).Value & "</td></tr>" & Chr(13)
        filestring = filestring & "       </table>" & Chr(13)
        filestring = filestring & "      ]]></description>" & Chr(13)
        filestring = filestring & "      <Point>" & Chr(13)
        filestring = filestring & "	      <coordinates>" & Format(Form1.khv.FocusPointLongitude, "###0.000000") & "," & Format(Form1.khv.FocusPointLatitude, "###0.000000") & ",0</coordinates>" & Chr(13)
        filestring = filestring & "      </Point>" & Chr(13)
        filestring = filestring & "   </Placemark>" & Chr(13)
        filestring = filestring & "</Document>" & Chr(13)
        filestring = filestring & "</kml>" & Chr(13)

        ' The same file under Form1.startpath is written again on each flight, replacing the
        ' previous contents, and is then opened with OpenKmlFile.
        Dim filewrite As New IO.StreamWriter(Form1.startpath + "\GESearchPlace.kml")
        filewrite.Write(filestring)
        filewrite.Close()

        Form1.khapp.OpenKmlFile(Form1.startpath + "\GESearchPlace.kml", 1)

        ' After loading the file, the view is set to Range 3000 with zero altitude, azimuth and
        ' tilt, and applied with SetCamera using 0.3 as its second argument.
        Form1.khv.Range = 3000
        Form1.khv.FocusPointAltitude = 0
        Form1.khv.Azimuth = 0
        Form1.khv.Tilt = 0
        Form1.khapp.SetCamera(Form1.khv, 0.3)

    End Sub

    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        ' Reuses the fly-to handler, which acts on the first selected cell's row.
        Button2_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Always returns True, whether it moved, hit an edge or failed.
    ''' </summary>
    Private Function NextPrePage(ByVal command As String)
        '查找搜索地名的前一页或后一页数据
        'command可输入值：next、previous
        If Trim(urlString) = "" Then
            ToolStripStatusLabel1.Text = "请输入要搜索的地名"
            Return True
        End If

        Dim nowPage As Integer = urlNow
        If command = "next" Then
            ' At the last or first page the call returns with nothing changed.
            If urlNow = urlCount Then Return True
            urlNow = urlNow + 1
        Else
            If urlNow = 1 Then Return True
            urlNow = urlNow - 1
        End If

        ' The page number and label change before the request is sent. A failed request leaves them
        ' on the new page while the old rows stay.
        Label2.Text = urlNow & "/" & urlCount

        Dim bytesCount As Integer = 0  '位元数组中位置
        Dim namePostion, tmpStr As String  '使用Infostring时循环累加寻找位置
        Dim countPosition, countPositionEnd As Integer '循环累加寻找位置
        Dim nowCount As Integer '循环计数器
        Dim urlCreat As String
        ' Changes pages by text replacement of the page number, e.g. "cp=1" becomes "cp=2" when
        ' moving from page 1 to page 2.
        urlCreat = Replace(urlString, "cp=" & nowPage, "cp=" & urlNow)
        urlString = urlCreat

        Dim allString As String = ""
        Dim myHttpWebRequest As Net.WebRequest '定义Web请求
        myHttpWebRequest = Net.WebRequest.Create(urlCreat)
        Dim myHttpWebResponse As Net.WebResponse '定义Web回应
        Dim infostring() As String '保存源代码
        Dim streamRead As IO.StreamReader '定义读数据流
        Dim streamStop As IO.Stream '停止数据流
        Try
            myHttpWebResponse = myHttpWebRequest.GetResponse
            streamStop = myHttpWebResponse.GetResponseStream
            streamRead = New IO.StreamReader(streamStop, System.Text.Encoding.GetEncoding("gb2312"))
            allString = streamRead.ReadToEnd()
            myHttpWebResponse.Close()
        Catch ex As Net.WebException
            ToolStripStatusLabel1.Text = "无法连接网络，请稍候再试"
            Return True
        End Try

        ' The grid is cleared only after a successful download, so a failed request keeps the
        ' previous rows shown.
        DataGridView1.Rows.Clear()  '清除表中所有行

        ' Parses the reply with the same record and field steps as Button1_Click; both must change
        ' together if the reply format changes.
        countPosition = InStr(allString, "infos.push")
        countPositionEnd = InStr(Microsoft.VisualBasic.Right(allString, allString.Length - countPosition), "</script>")
        allString = Mid(allString, countPosition, countPositionEnd)
        allString = Replace(allString, """", "")
        infostring = Split(allString, ";")
        Dim InfoCount As Integer = infostring.GetUpperBound(0)
        tmpStr = ""
        namePostion = ""
        nowCount = 0
        For bytesCount = 0 To InfoCount
            tmpStr = Trim(infostring(bytesCount))
            If InStr(tmpStr, "infos.push") > 0 Then
                DataGridView1.Rows.Add()

                'city
                countPosition = Len(tmpStr) - InStr(tmpStr, "city:") - Len("city:") + 1
                namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                DataGridView1.Rows(nowCount).Cells(0).Value = Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)

                'name
                countPosition = Len(tmpStr) - InStr(tmpStr, "n:") - Len("n:") + 1
                namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                DataGridView1.Rows(nowCount).Cells(1).Value = Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)

                'lng
                countPosition = Len(tmpStr) - InStr(tmpStr, "lng:") - Len("lng:") + 1
                namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                DataGridView1.Rows(nowCount).Cells(2).Value = Int(Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)) / 100000

                'lat
                countPosition = Len(tmpStr) - InStr(tmpStr, "lat:") - Len("lat:") + 1
                namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                DataGridView1.Rows(nowCount).Cells(3).Value = Int(Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)) / 100000

                'address
                countPosition = Len(tmpStr) - InStr(tmpStr, "address:") - Len("address:") + 1
                namePostion = Microsoft.VisualBasic.Right(tmpStr, countPosition)
                DataGridView1.Rows(nowCount).Cells(4).Value = Microsoft.VisualBasic.Left(namePostion, InStr(namePostion, ",") - 1)

                nowCount = nowCount + 1
            End If
        Next

        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        '查找搜索地名的前一页数据
        NextPrePage("previous")
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        '查找搜索地名的后一页数据
        NextPrePage("next")
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Enter (Chr(13)) in the search box runs the same search as Button1.
        If e.KeyChar = Chr(13) Then Button1_Click(sender, e)
    End Sub

    Private Sub Form7_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Hide()
        ' The form is hidden in every case, but the close is cancelled only when the user closes
        ' it. The search results, page state and calibration table therefore stay for the next
        ' showing, while other close reasons let the form close.
        e.Cancel = (e.CloseReason = CloseReason.UserClosing)
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        '清除用google earth中所有的搜索地名
        Dim gefc As EARTHLib.FeatureCollectionGE
        Dim gef As EARTHLib.FeatureGE
        ' Looks only at the direct children of the temporary places for the document name written
        ' by Button2_Click.
        gefc = Form1.khapp.GetTemporaryPlaces.GetChildren
        For Each gef In gefc
            ' Hides the first match and stops, so only one such placemark document is hidden per
            ' click even if several were opened.
            If gef.Name = "GEtSearchPlace" Then
                gef.Visibility = 0
                Exit Sub
            End If
        Next

    End Sub

End Class
