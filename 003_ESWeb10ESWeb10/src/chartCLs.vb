' Builds chart images for a page in two passes over the same chart XML nodes. setChartsObj numbers
' each chart node and gives it a unique gif path in its "no" and "fileName" attributes. It also
' places an img tag for that path inside the page's sheet panels. setCharts then renders each node
' with Office Web Components and exports the gif to that stored path, so setChartsObj must run on
' the nodes first. Series categories and values come from a grid of cell items indexed by sheet,
' row and column, resolved by getValues.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl
Imports System.Xml
Imports System.Data.OleDb
Imports OWC 'Microsoft Office Web Components 11.0 Object Library
Imports System.Runtime.InteropServices
Partial Public Class chartCLs

    Public Shared Sub setChartsObj(ByRef page As Page, ByRef ChartsNode As XmlElement, ByVal bkNode As XmlElement, Optional ByRef handle As EventHandler = Nothing)
        Dim no As Integer = 0 '代表根据此节里面包括几个图表？
        Dim ChartNode As XmlElement
        If ChartsNode Is Nothing Then Exit Sub
        If ChartsNode.ChildNodes.Count = 0 Then Exit Sub
        ' Charts are numbered from 1 in document order; the number keeps control IDs unique when
        ' one sheet holds several charts.
        For Each ChartNode In ChartsNode
            no = no + 1   '给图表编号
            setChartObj(page, ChartNode, bkNode, handle, no)   '设置图表
        Next
    End Sub

    Private Shared Sub setChartObj(ByRef page As Page, ByRef ChartNode As XmlElement, ByVal bkNode As XmlElement, ByRef handle As EventHandler, ByVal no As Integer)
        '不支持动态插入Office控件 VSTT 2005-6-1 TD 2366
        Dim sheet As Integer = ChartNode.Attributes("sheet").Value

        If ChartNode Is Nothing Then Exit Sub

        ChartNode.SetAttribute("no", no)

        '扫描目录，删除过期文件
        Dim fileDir As String = page.Server.MapPath("../chart")
        Dim fileRel As String = "../chart"
        Dim filename As String
        Dim file_time As String
        Randomize()
        ' The name is the current time as an OLE date plus a random fraction, so two charts made
        ' in the same instant still get different files.
        file_time = Now.ToOADate().ToString() & Rnd & ".gif"
        filename = fileDir & "\" & file_time
        Dim real_filename As String
        real_filename = fileRel & "/" & file_time
        ' The full disk path is stored on the node so setChart can export the picture to it later;
        ' the browser is given the relative path instead.
        ChartNode.SetAttribute("fileName", filename)


        '获取图片位置信息
        Dim PanelMain As Panel = CType(page.FindControl("PanelTotal").FindControl("Panel" & sheet).FindControl("PanelMain" & sheet), Panel)
        ' Default position is 100pt left, 350pt top; top is read only when left is present.
        Dim leftNoun As Single = 100, topNoun As Single = 350
        If Not ChartNode.Attributes("left") Is Nothing Then
            leftNoun = ChartNode.GetAttribute("left")
            topNoun = ChartNode.GetAttribute("top")
        End If
        '判断图片所在sheet是否存在ctrl,不存在，加入
        Dim ctrlPanel As Panel = PanelMain.FindControl("chartBox" & sheet & "_" & no.ToString)
        ' Controls are added only when missing, so repeated calls in one request do not duplicate
        ' the box or image; an existing image keeps its earlier src.
        If ctrlPanel Is Nothing Then
            ctrlPanel = New Panel
            ctrlPanel.ID = "chartBox" & sheet & "_" & no.ToString
            ctrlPanel.Attributes.Add("style", "left:" & leftNoun & "pt;top:" & topNoun & "pt;position:absolute;z-index:4;cursor:move;")
            PanelMain.Controls.Add(ctrlPanel)
        End If
        Dim ctrlLbl As Label = ctrlPanel.FindControl("chartLbl" & sheet & "_" & no.ToString)

        If ctrlLbl Is Nothing Then
            ctrlLbl = New Label

            ctrlLbl.ID = "chartLbl" & sheet & "_" & no.ToString
            ' The mouse handlers hand the box panel to the client chart script for dragging and
            ' for the chart menu; onmouseenter clears onmouseover so the menu is set up only once.
            ctrlLbl.Text = "<img id='chartImg" & sheet & "_" & no.ToString & "' " & _
            " src='" & real_filename & "' class='chart' " & _
            " onmousedown='javascript:ES.chart.moveChart(event, typeof(this.parentElement)==""undefined"" ? this.parentNode.parentNode : this.parentElement.parentElement);'" & _
            " onmouseover='javascript:if (window.createMenu) ES.chart.initChartMenu(event);'" & _
            " onmouseenter='javascript:if (this.onmouseover) {this.onmouseover="""";} if (window.createMenu) {ES.chart.initChartMenu(event);}'/><br/>"
            ctrlPanel.Controls.Add(ctrlLbl)

        End If
        ' The chart directory is passed to the old-file cleanup only after this chart's controls
        ' are in place.
        PubWeb.DeleteOldFileInDir(fileDir)

    End Sub

    Public Shared Sub setCharts(ByVal ChartsNode As XmlElement, ByVal arrTotal As ArrayList)
        Dim ChartNode As XmlNode
        Dim ChartDoc As New XmlDocument
        If ChartsNode Is Nothing Then Exit Sub
        If ChartsNode.ChildNodes.Count = 0 Then Exit Sub
        For Each ChartNode In ChartsNode
            setChart(ChartNode, arrTotal)
        Next
    End Sub

    ''' <summary>
    ''' Builds one chart in a fresh ChartSpace from the node's chartType, series, title, axes and
    ''' legend settings, then exports it as a gif of the node's width and height. Returns True on
    ''' success; on an exception the ChartSpace is still released in Finally and the exception
    ''' propagates.
    ''' </summary>
    Public Shared Function setChart(ByVal ChartNode As XmlElement, ByVal mArrV As ArrayList) As Boolean
        Dim myArrCatagory As ArrayList
        Dim ChartSpace0 As OWC.ChartSpace
        ChartSpace0 = New OWC.ChartSpaceClass
        Try
        Dim ch As OWC.WCWebChart
        Dim myAxis As OWC.WCAxis
        Dim objChart As OWC.WCChart

        Dim objSeries As OWC.WCSeries
        Dim objTitle As OWC.WCTitle
        '属性对象
        myAxis = Nothing
        objChart = ChartSpace0.Charts.Add
        '对象
        Dim objfont As OWC.OWCFont
        Dim objDataLabels As OWC.WCDataLabels
        Dim oComment As XmlElement
        Dim objLegend As OWC.WCLegend
        'x,y,z轴子类
        Dim axisXNodes As XmlNodeList
        Dim axis As String
        Dim chartType As XmlElement
        chartType = ChartNode.SelectSingleNode("chartType")
        If chartType.InnerText <> "" Then
            ' The text is converted to the OWC chart type enum value.
            objChart.Type = chartType.InnerText
        End If

        Dim seriesNode As XmlElement
        Dim arrV As ArrayList = Nothing
        Dim seriesParaNodes As XmlNodeList
        seriesParaNodes = ChartNode.SelectNodes("datasource/series")
        '$$图表数据
        For Each seriesNode In seriesParaNodes
            objSeries = objChart.SeriesCollection.Add
            chartType = seriesNode.SelectSingleNode("caption")
            If Not chartType.Attributes("type") Is Nothing Then
                ' Caption type 0 takes the series name from a cell: sheet is 1-based, while r1 and
                ' c1 index the grid directly, so sheet 2, r1 3, c1 1 reads mArrV(1)(3)(1)("v").
                If chartType.Attributes("type").Value = 0 Then
                    '创建图表单元格
                    Dim xSheet, xCaption As String
                    Dim xR1, xC1 As Integer
                    '将字符串转化为整型
                    xSheet = chartType.Attributes("sheet").Value
                    xR1 = chartType.GetAttribute("r1")
                    xC1 = chartType.GetAttribute("c1")
                    xCaption = mArrV(xSheet - 1)(xR1)(xC1).item("v")
                    objSeries.Caption = xCaption
                Else
                    objSeries.Caption = chartType.InnerText
                End If
            Else
                objSeries.Caption = chartType.InnerText
            End If
            '------ 图表类别,图表值 ------
            myArrCatagory = New ArrayList()
            chartType = seriesNode.SelectSingleNode("catagory/item")
            If Not chartType Is Nothing Then
                ' Categories must be collected before values, because getValues drops paired
                ' category entries while reading values.
                getValues(chartType, mArrV, "catagory", myArrCatagory, arrV)
            End If

            arrV = New ArrayList
            chartType = seriesNode.SelectSingleNode("values/item")
            If Not chartType Is Nothing Then
                getValues(chartType, mArrV, "value", myArrCatagory, arrV)
            End If

            ' Without categories only values are set, leaving the category axis to OWC's defaults.
            If myArrCatagory.Count > 0 Then
                '设置图表横坐标范围
                objSeries.SetData(OWC.ChartDimensionsEnum.chDimCategories, -1, myArrCatagory.ToArray)
            End If
            objSeries.SetData(OWC.ChartDimensionsEnum.chDimValues, -1, arrV.ToArray)

            If Not seriesNode.SelectSingleNode("dataLabel") Is Nothing Then
                If seriesNode.SelectSingleNode("dataLabel").Attributes("ifHas").Value = "1" Then

                    objDataLabels = objSeries.DataLabelsCollection.Add
                    If Not seriesNode.SelectSingleNode("dataLabel").Attributes("ShowValue") Is Nothing Then
                        If seriesNode.SelectSingleNode("dataLabel").Attributes("ShowValue").Value = "1" Then
                            objDataLabels.HasValue = True
                        End If
                    End If
                    If Not seriesNode.SelectSingleNode("dataLabel").Attributes("ShowPercentage") Is Nothing Then
                        If seriesNode.SelectSingleNode("dataLabel").Attributes("ShowPercentage").Value = "1" Then
                            ' Percentage takes priority: when both ShowValue and ShowPercentage
                            ' are "1", only the percentage is shown.
                            objDataLabels.HasValue = False
                            objDataLabels.HasPercentage = True
                        End If
                    End If
                    If Not seriesNode.SelectSingleNode("dataLabel").Attributes("ShowCategoryName") Is Nothing Then
                        If seriesNode.SelectSingleNode("dataLabel").Attributes("ShowCategoryName").Value = "1" Then
                            objDataLabels.HasCategoryName = True
                        End If
                    End If
                    If Not seriesNode.SelectSingleNode("dataLabel").Attributes("ShowSeriesName") Is Nothing Then
                        If seriesNode.SelectSingleNode("dataLabel").Attributes("ShowSeriesName").Value = "1" Then
                            objDataLabels.HasSeriesName = True
                        End If
                    End If

                    objDataLabels.Position = 0
                End If
            End If
        Next  '完成图表数据设置
        objChart.HasTitle = False
        chartType = ChartNode.SelectSingleNode("chartOption/title")
        If Not chartType Is Nothing Then
            If Not chartType.Attributes("caption") Is Nothing Then
                If chartType.Attributes("caption").Value <> "" Then
                    objChart.HasTitle = True
                    objTitle = objChart.Title
                    objTitle.Caption = chartType.Attributes("caption").Value

                    If chartType.ChildNodes.Count > 0 Then 'font 
                        objfont = objTitle.Font
                        setFont(objfont, chartType.ChildNodes(0))
                    End If
                End If
            End If
        End If

        axisXNodes = ChartNode.SelectNodes("chartOption/axes")
        For Each chartType In axisXNodes
            axis = chartType.Attributes("type").Value.ToLower
            ' For the x axis the category axis is looked for among the chart's axes.
            If axis = "x" Then
                For Each myAxis In objChart.Axes
                    If myAxis.Type = OWC.ChartAxisTypeEnum.chCategoryAxis Then
                        Exit For
                    End If
                Next
            ElseIf axis = "y" Then
                ' For the y axis MajorUnit applies to every axis in the collection, and only when
                ' the attribute is a positive number.
                For Each myAxis In objChart.Axes
                    '设置Y轴最小长度
                    Dim xLenMm As Long
                    If Not chartType.Attributes("MajorUnit") Is Nothing Then
                        xLenMm = chartType.GetAttribute("MajorUnit")
                    End If

                    If xLenMm > 0 Then
                        myAxis.MajorUnit = xLenMm
                    End If

                Next
            ElseIf axis = "z" Then
                ' The z axis gets no title or unit settings.
                myAxis = Nothing
            End If
            '2005-2-25
            '仅当不是Z轴的时候设置title
            If Not myAxis Is Nothing Then
                myAxis.HasTitle = False
                oComment = chartType.SelectSingleNode("title")
                If Not oComment Is Nothing Then
                    myAxis.HasTitle = True
                    objTitle = myAxis.Title
                    ' A title element without a caption turns the axis title back off, though a
                    ' font child is still applied.
                    If Not oComment.Attributes.GetNamedItem("caption") Is Nothing Then
                        objTitle.Caption = oComment.Attributes("caption").Value

                    Else
                        myAxis.HasTitle = False
                    End If

                    If oComment.ChildNodes.Count > 0 Then 'font 
                        objfont = objTitle.Font
                        setFont(objfont, oComment.ChildNodes(0))
                    End If
                End If

                ' These flags only switch features on; a value other than 1 leaves OWC's default.
                If chartType.Attributes("HasAutoMajorUnit").Value = 1 Then
                    myAxis.HasAutoMajorUnit = True
                End If

                If chartType.Attributes("HasAutoMinorUnit").Value = 1 Then
                    myAxis.HasAutoMinorUnit = True
                End If

                If chartType.Attributes("HasMajorGridlines").Value = 1 Then
                    myAxis.HasMajorGridlines = True
                End If
                If chartType.Attributes("HasMinorGridlines").Value = 1 Then
                    myAxis.HasMinorGridlines = True
                End If
            End If
        Next '  For Each chartType In axisXNodes

        '2005-2-25
        '设置图例
        chartType = ChartNode.SelectSingleNode("chartOption/legend")
        If Not chartType Is Nothing Then
            If chartType.Attributes("ifHas").Value = 1 Then
                objChart.HasLegend = True
                objLegend = objChart.Legend
                If Not chartType.Attributes("position") Is Nothing Then
                    ' Position "0" leaves the legend where OWC puts it; other values are passed
                    ' through as the position enum.
                    If chartType.GetAttribute("position") <> "0" Then
                        objLegend.Position = chartType.Attributes("position").Value
                    End If
                End If


                If chartType.ChildNodes.Count > 0 Then 'font 
                    objfont = objLegend.Font
                    setFont(objfont, chartType.ChildNodes(0))
                End If
            End If
        End If


        Dim iWidth As Integer
        Dim iHeight As Integer
        ''2005-2-28
        iWidth = ChartNode.Attributes("width").Value
        iHeight = ChartNode.Attributes("height").Value
        ' Zero or negative sizes fall back to 100 by 100.
        If iWidth <= 0 Then iWidth = 100 '设置默认大小
        If iHeight <= 0 Then iHeight = 100
        ' The ChartSpace is used through the WCWebChart interface to reach ExportPicture.
        ch = ChartSpace0

        ch.ExportPicture(ChartNode.GetAttribute("fileName"), "gif", iWidth, iHeight)


        Return True
        Finally
            PubWeb.ReleaseComObject(ChartSpace0)
        End Try
    End Function

    ''' <summary>
    ''' Appends either the cells of a range (type 0) or the node's own text to the category or value
    ''' list, chosen by flag. For a range, rows r1 to r2 and columns c1 to c2 are scanned row by row
    ''' from sheet number sheet (1-based).
    ''' </summary>
    Private Shared Sub getValues(ByVal oNodeC As XmlElement, ByVal mArrV As ArrayList, ByVal flag As String, ByRef arrCatagory As ArrayList, ByRef arrValues As ArrayList)
        Dim myR1, myR2, myC1, myC2 As Long
        Dim myI, myJ As Long
        Dim mySheet As Integer
        Dim mySpace As String = String.Empty
        Dim myV As String '取代sheet.getCells(myR, myC).value，去掉cellValue.value
        Dim ifValueCell As Boolean

        If oNodeC.Attributes("type").Value = 0 Then
            With oNodeC
                myR1 = .GetAttribute("r1")
                myR2 = .GetAttribute("r2")
                myC1 = .GetAttribute("c1")
                myC2 = .GetAttribute("c2")
                mySheet = .Attributes("sheet").Value
            End With
            '扫描单元格,并加入数组和字符串
            For myI = myR1 To myR2
                For myJ = myC1 To myC2
                    myV = CType(mArrV(mySheet - 1)(myI)(myJ).item("v"), String)
                    If flag = "catagory" Then
                        ' Empty category cells get one more space than the previous one (" ", "
                        ' ", ...), so each blank category has a distinct label.
                        If myV = "" Then
                            mySpace = mySpace & " "
                            myV = mySpace
                        End If
                        arrCatagory.Add(myV)

                    ElseIf flag = "value" Then

                        ifValueCell = True
                        ' A value that is empty or "0" whose matching category (at the current
                        ' value count) is blank or "0" is skipped, and that category is removed to
                        ' keep both lists aligned. Example: categories A, " ", C with values 5,
                        ' "", 7 give categories A, C and values 5, 7.
                        If (myV = "" OrElse myV = "0") AndAlso arrCatagory.Count > arrValues.Count Then
                            If Trim(CStr(arrCatagory(arrValues.Count))) = "" _
                            OrElse arrCatagory(arrValues.Count) = "0" Then
                                ifValueCell = False
                                arrCatagory.RemoveAt(arrValues.Count)
                            End If
                        End If

                        If ifValueCell = True Then
                            If myV IsNot Nothing AndAlso myV.Length = 0 Then
                                ' Remaining empty values are stored as "0".
                                myV = 0
                            End If
                            arrValues.Add(myV)
                        End If
                    End If
                Next
            Next
        Else
            myV = oNodeC.InnerText

            If flag = "catagory" Then
                arrCatagory.Add(myV)
            ElseIf flag = "value" Then
                arrValues.Add(myV)
            End If
        End If
    End Sub

End Class
