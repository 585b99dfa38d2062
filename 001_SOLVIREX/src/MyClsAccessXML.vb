' Reads and writes settings kept in a small XML file whose root holds named sections, each section
' holding item elements whose key, value and three attributes form rows. The read methods load the
' file, pick root children by case-insensitive name and copy item attributes into DataTable rows,
' returning whatever was gathered when anything fails. The write methods reload the file, drop
' every root child of the chosen name, append a fresh section with new items and save, so each
' write replaces the section wholesale. ListViewToDataTable turns a ListView into a table shaped
' for XMLWriteDataTable, and a single namespaced value can be read with ReadNodeValueByXMLnsURL.
Namespace SOLVIREX
Public Class MyClsAccessXML
    ''' <summary>
    ''' 根据XMLnsURL和节点名读取节点值
    ''' </summary>
    ''' <param name="XMLPath">XML路径</param>
    ''' <param name="XMLnsURL">XMLns命名空间URL</param>
    ''' <param name="NodeName">节点名</param>
    ''' <returns>节点值</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function ReadNodeValueByXMLnsURL(XMLPath As String, XMLnsURL As String, NodeName As String) As String

        Try
            ' Load errors such as a missing file or malformed XML land in the empty Catch, so the
            ' caller gets the same empty string as when no node matches.
            Dim xmlDoc As System.Xml.Linq.XDocument = System.Xml.Linq.XDocument.Load(XMLPath)

            '创建带有XMLclass地址的XNamespace变量
            Dim xmlNS As System.Xml.Linq.XNamespace = XMLnsURL

            '使用匿名方式包含上面声明的XNamespace进行XML节点访问
            Dim ResultX = xmlDoc.Descendants(xmlNS + NodeName).FirstOrDefault()

            ' Descendants searches the whole tree, so the first match in document order wins at
            ' any depth, and Value joins the text of every text node inside it.
            If ResultX IsNot Nothing Then
                Return ResultX.Value
            End If
        Catch ex As Exception

        End Try

        Return ""
    End Function
    ''' <summary>
    ''' 读取XML文件
    ''' </summary>
    ''' <param name="XMLPath">XML文件的完整路径</param>
    ''' <param name="XMLNodeName">XML根下面你打算返回的节点名称,将此节点当做DataTable进行处理</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function XMLRead1(ByVal XMLPath As String, ByVal XMLNodeName As String) As DataTable
        Dim dt As New DataTable
        ' One buffer is reused for every row; Rows.Add copies its values into the new row, so
        ' overwriting it for the next item leaves earlier rows intact.
        Dim detailInfo(0) As String
        Try


            ' The key column is added before the file is loaded, so even a failed load returns a
            ' one-column table with no rows.
            dt.Columns.Add("key", GetType(System.String))
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(XMLPath)
            ' Only direct children of the root are scanned, and every one whose name matches is
            ' read, so two sections of the same name both contribute rows.
            Dim xmlNode As Xml.XmlNodeList = xmlDoc.DocumentElement.ChildNodes
            For Each element As Xml.XmlElement In xmlNode
                ' A failure inside one section, such as an item without a key attribute, stops
                ' that section at that item but keeps its earlier rows and lets later sections
                ' still be read.
                Try

                    ' Case is ignored, so a section named Users matches a request for users.
                    If element.Name.ToLower = XMLNodeName.ToLower Then
                        Dim sonNode As Xml.XmlNodeList = element.ChildNodes
                        If sonNode.Count > 0 Then
                            For Each e As Xml.XmlElement In sonNode
                                detailInfo(0) = e.Attributes("key").Value
                                dt.Rows.Add(detailInfo)

                            Next
                        End If
                    End If

                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

        Return dt
    End Function
    ''' <summary>
    ''' 读取XML文件，返回包含两列的DataTable，列名为key 和 value
    ''' </summary>
    ''' <param name="XMLPath">XML文件的完整路径</param>
    ''' <param name="XMLNodeName">XML根下面你打算返回的节点名称,将此节点当做DataTable进行处理</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function XMLRead2(ByVal XMLPath As String, ByVal XMLNodeName As String) As DataTable
        Dim dt As New DataTable
        Dim detailInfo(1) As String
        Try


            dt.Columns.Add("key", GetType(System.String))
            dt.Columns.Add("value", GetType(System.String))
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(XMLPath)
            Dim xmlNode As Xml.XmlNodeList = xmlDoc.DocumentElement.ChildNodes
            For Each element As Xml.XmlElement In xmlNode
                Try
                    If element.Name.ToLower = XMLNodeName.ToLower Then

                        Dim sonNode As Xml.XmlNodeList = element.ChildNodes
                        If sonNode.Count > 0 Then
                            For Each e As Xml.XmlElement In sonNode
                                detailInfo(0) = e.Attributes("key").Value
                                ' If an item lacks a value attribute, the lookup yields Nothing
                                ' before Rows.Add runs, so neither its key nor any later item in
                                ' that section is added.
                                detailInfo(1) = e.Attributes("value").Value
                                dt.Rows.Add(detailInfo)
                            Next
                        End If
                    End If
                Catch ex As Exception

                End Try

            Next
        Catch ex As Exception

        End Try
        Return dt
    End Function
    ''' <summary>
    ''' 读取XML文件，返回包含三列的DataTable，列名为key 和 Value 再加一个
    ''' </summary>
    ''' <param name="XMLPath">XML文件的完整路径</param>
    ''' <param name="XMLNodeName">XML根下面你打算返回的节点名称,将此节点当做DataTable进行处理</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function XMLRead3(ByVal XMLPath As String, ByVal XMLNodeName As String) As DataTable
        Dim dt As New DataTable
        Dim detailInfo(2) As String
        Try


            dt.Columns.Add("key", GetType(System.String))
            dt.Columns.Add("value", GetType(System.String))
            ' The third column is named three, matching the attribute XMLWriteDataTable gives to a
            ' table's third column.
            dt.Columns.Add("three", GetType(System.String))
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(XMLPath)
            Dim xmlNode As Xml.XmlNodeList = xmlDoc.DocumentElement.ChildNodes
            For Each element As Xml.XmlElement In xmlNode
                Try
                    If element.Name.ToLower = XMLNodeName.ToLower Then
                    Dim sonNode As Xml.XmlNodeList = element.ChildNodes
                    If sonNode.Count > 0 Then
                        For Each e As Xml.XmlElement In sonNode
                            detailInfo(0) = e.Attributes("key").Value
                            detailInfo(1) = e.Attributes("value").Value
                            detailInfo(2) = e.Attributes("three").Value
                            dt.Rows.Add(detailInfo)
                        Next
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
        Return dt
    End Function
    ''' <summary>
    ''' 向XML文件写入一个DataTable
    ''' </summary>
    ''' <param name="XMLPath">XML文件的完整路径</param>
    ''' <param name="XMLNodeName">XML根下面你打算写入的子节点名称</param>
    ''' <param name="DataTableName">要写入的DataTable</param>
    ''' <returns>False when the file could not be loaded or saved</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function XMLWriteDataTable(ByVal XMLPath As String, ByVal XMLNodeName As String,
                                                  ByVal DataTableName As DataTable) As Boolean
        Try
            ' Columns are counted once; each item gets one attribute per column, taken by position
            ' rather than by column name.
            Dim fieldCount As Integer = DataTableName.Columns.Count
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(XMLPath)

            '定义节点对象
            Dim node As Xml.XmlNode
            '定义节点列表
            Dim nodelists As Xml.XmlNodeList

            node = xmlDoc.DocumentElement
            '把要修改的节点前的节点赋于节点列表
            nodelists = node.ChildNodes
            '删除节点
            For Each NOD As Xml.XmlNode In nodelists.Cast(Of Xml.XmlNode).ToList()
                If NOD.Name.ToLower = XMLNodeName.ToLower Then
                    node.RemoveChild(NOD)
                End If
            Next

            '新建节点
            Dim sonNode = xmlDoc.CreateNode(Xml.XmlNodeType.Element, XMLNodeName, "")
            sonNode.InnerText = ""
            '添加前两个节点，生成好相对XML节点结构
            Dim newNode = node.AppendChild(sonNode)
            '循环写入
            For Each row As DataRow In DataTableName.Rows
                '创建元素
                Dim xmlNodeE As Xml.XmlElement = xmlDoc.CreateElement("item")

                '添加第一个属性
                xmlNodeE.SetAttribute("key", row(0).ToString)

                '循环添加其余的属性集合
                For i As Integer = 1 To fieldCount - 1
                    ' The second and third columns become the value and three attributes that
                    ' XMLRead2 and XMLRead3 read back; any further column becomes value3, value4 and
                    ' so on.
                    xmlNodeE.SetAttribute(If(i = 1, "value", If(i = 2, "three", "value" & i)), row(i).ToString)
                Next

                ' For example, a row ("a", "1", "x", "z") becomes an item with key="a", value="1",
                ' three="x" and value3="z".
                newNode.AppendChild(xmlNodeE)
            Next


            Call xmlDoc.Save(XMLPath)
            ' The caller's DataTable is disposed only after a successful save; on failure it is
            ' left as is and False is returned.
            DataTableName.Dispose()
            Return True
        Catch ex As Exception

        End Try
        ' Nothing is written before Save, so a failure while loading or building the document
        ' leaves the file unchanged.
        Return False
    End Function
    ''' <summary>
    ''' 向XML文件写入一个key和value
    ''' </summary>
    ''' <param name="XMLPath">XML文件路径</param>
    ''' <param name="XMLNodeName">根节点下面要新增的节点名称</param>
    ''' <param name="Key">节点Key</param>
    ''' <param name="Value">节点Value</param>
    ''' <returns>False when the file could not be loaded or saved</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function XMLWriteNode(ByVal XMLPath As String, ByVal XMLNodeName As String,
                                          ByVal Key As String, ByVal Value As String) As Boolean
        Try
            Dim xmlDoc As New Xml.XmlDocument
            xmlDoc.Load(XMLPath)

            '定义节点对象
            Dim node As Xml.XmlNode
            '定义节点列表
            Dim nodelists As Xml.XmlNodeList

            node = xmlDoc.DocumentElement
            '把要修改的节点前的节点赋于节点列表
            nodelists = node.ChildNodes
            '删除节点
            For Each NOD As Xml.XmlNode In nodelists.Cast(Of Xml.XmlNode).ToList()
                ' As in XMLWriteDataTable, the whole section is replaced, so afterwards it holds
                ' exactly one item with this key and value and items saved there earlier are gone.
                If NOD.Name.ToLower = XMLNodeName.ToLower Then
                    node.RemoveChild(NOD)
                End If
            Next


            '新建一个标准NODE节点
            Dim sonNode = xmlDoc.CreateNode(Xml.XmlNodeType.Element, XMLNodeName, "")
            sonNode.InnerText = ""
            '添加前两个节点，生成好相对XML节点结构
            Dim newNode = node.AppendChild(sonNode)

            '创建元素
            Dim xmlNodeE As Xml.XmlElement = xmlDoc.CreateElement("item")
            '添加属性
            xmlNodeE.SetAttribute("key", Key)
            ' Only key and value are written, so XMLRead2 reads this item back while XMLRead3
            ' skips it for lacking a three attribute.
            xmlNodeE.SetAttribute("value", Value)
            '把上面创建的节点对象，添加到XML文档上
            newNode.AppendChild(xmlNodeE)
            '更新XML文件
            xmlDoc.Save(XMLPath)
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function
    ''' <summary>
    ''' 把一个ListView转换为DataTable
    ''' </summary>
    ''' <param name="ListViewName">ListView的名称</param>
    ''' <returns>DataTable</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function ListViewToDataTable(ByVal ListViewName As ListView) As DataTable
        ' With checkboxes on, one extra buffer slot and one extra column hold the checked state;
        ' for three columns with checkboxes the buffer has indexes 0 to 3 and the table gets key,
        ' value1, value2 and value3.
        Dim ColumnCount As Integer = ListViewName.Columns.Count '获取ListView的列数
        Dim IsCheckBoxes As Boolean = ListViewName.CheckBoxes '获取ListView是否启用CheckBoxes;True表示启用;False表示停用  
        Dim dt As New DataTable
        Dim detailInfo() As String
        Dim a As Integer
        If Not IsCheckBoxes Then
            '不启用CheckBoxes
            ReDim detailInfo(0 To ColumnCount - 1)
        Else
            '启用CheckBoxes
            ReDim detailInfo(0 To ColumnCount)
        End If
        dt.Columns.Add("key", GetType(System.String)) '添加第一列结构，不可重复
        '根据CheckBoxes来构建DataTable 
        For index As Integer = 1 To ColumnCount - 1
            dt.Columns.Add("value" & index, GetType(System.String)) '添加其余列的结构，第2-last列结构可重复
            ' a ends as the last column index, ColumnCount - 1, or stays 0 when the ListView has a
            ' single column, in which case the checkbox column becomes value1.
            a = index
        Next index
        If IsCheckBoxes Then
            dt.Columns.Add("value" & (a + 1), GetType(System.String)) '添加第last列结构，可重复
        End If
        For Each listViewItem As ListViewItem In ListViewName.Items
            detailInfo(0) = listViewItem.Text '获取ListView主项文本 
            For i As Integer = 1 To ColumnCount - 1
                ' Subitems are read by position, so each item needs a subitem for every column
                ' index up to ColumnCount - 1.
                detailInfo(i) = listViewItem.SubItems(i).Text '获取ListView子项文本 
                a = i
            Next
            ' The checked state is stored as the text True or False; handing this table to
            ' XMLWriteDataTable puts it in the attribute for its position, for example three for a
            ' two-column ListView.
            If IsCheckBoxes Then detailInfo(a + 1) = CStr(listViewItem.Checked) '获取ListView复选框值              
            dt.Rows.Add(detailInfo)
        Next
        Return dt
    End Function


End Class
End Namespace
