' Stand-in for Microsoft.Office.Interop.Excel.dll (COM interop with Microsoft Excel, a host program
' that this machine lacks). Only what GetData.DepositSlips.vb and SmartService.KtrackGoObjectionsAndDepositSlips.vb use. Workbooks, sheet
' names and cells live in memory; a workbook is opened from, and saved as, an XML Spreadsheet 2003
' file (the form the ReportViewer stand-in renders).
Namespace Microsoft.Office.Interop.Excel

    ' Only named by an Imports alias in SmartService.KtrackGoObjectionsAndDepositSlips.vb.
    Public Enum XlFileFormat
        xlWorkbookNormal = -4143
    End Enum

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks()

        ' No Excel process is started, so there is nothing to end.
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Private ReadOnly items As New List(Of Workbook)

        ' A blank workbook, or one made from the sheets of a template file.
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            Dim wb As New Workbook(Me)
            If Template IsNot Nothing Then wb.Load(CStr(Template))
            items.Add(wb)
            Return wb
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        ' 1-based, as in Excel.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                Return items(CInt(Index) - 1)
            End Get
        End Property

        Friend Sub Remove(ByVal wb As Workbook)
            items.Remove(wb)
        End Sub
    End Class

    Public Class Workbook
        Private ReadOnly owner As Workbooks
        Private ReadOnly allSheets As Sheets

        Friend Sub New(ByVal owner As Workbooks)
            Me.owner = owner
            allSheets = New Sheets(Me)
            allSheets.Add()
        End Sub

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return allSheets
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return allSheets
            End Get
        End Property

        Public Sub SaveCopyAs(ByVal Filename As Object)
            Dim xml As New XElement(Ss + "Workbook", New XAttribute(XNamespace.Xmlns + "ss", Ss.NamespaceName),
                allSheets.items.Select(Function(ws) New XElement(Ss + "Worksheet", New XAttribute(Ss + "Name", ws.Name), New XElement(Ss + "Table",
                    ws.Rows().Select(Function(r) New XElement(Ss + "Row", r.Select(Function(v) New XElement(Ss + "Cell",
                        New XElement(Ss + "Data", New XAttribute(Ss + "Type", "String"), Convert.ToString(v))))))))))
            IO.File.WriteAllText(CStr(Filename), "<?xml version=""1.0""?>" & xml.ToString())
        End Sub

        ' The sheets of an XML Spreadsheet file, in its order, in place of the blank one.
        Friend Sub Load(ByVal path As String)
            allSheets.items.Clear()
            For Each sheet In XDocument.Load(path).Root.Elements(Ss + "Worksheet")
                Dim ws As New Worksheet(allSheets, sheet.Attribute(Ss + "Name").Value)
                allSheets.items.Add(ws)
                Dim r As Integer = 0
                For Each row In sheet.Descendants(Ss + "Row")
                    r += 1
                    Dim c As Integer = 0
                    For Each cell In row.Elements(Ss + "Cell")
                        c += 1
                        ws.Cells(r, c) = cell.Value
                    Next
                Next
            Next
        End Sub

        Private Shared ReadOnly Ss As XNamespace = "urn:schemas-microsoft-com:office:spreadsheet"

        ' Nothing is ever saved here, so SaveChanges has no effect.
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
            owner.Remove(Me)
        End Sub
    End Class

    Public Class Sheets
        Private ReadOnly parent As Workbook
        Friend ReadOnly items As New List(Of Worksheet)
        Private created As Integer

        Friend Sub New(ByVal parent As Workbook)
            Me.parent = parent
        End Sub

        ' A new sheet goes first, ahead of the others (Excel puts it before the active sheet).
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Worksheet
            created += 1
            Dim ws As New Worksheet(Me, "Sheet" & created)
            items.Insert(0, ws)
            Return ws
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        ' 1-based index or sheet name, as in Excel.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then Return items.First(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return items(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend owner As Sheets
        Private ReadOnly values As New Dictionary(Of Long, Object)

        Friend Sub New(ByVal owner As Sheets, ByVal name As String)
            Me.owner = owner
            Me.Name = name
        End Sub

        Public Property Name As String

        ' One cell by 1-based row and column.
        Public Property Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Object
            Get
                Dim v As Object = Nothing
                values.TryGetValue(CellKey(RowIndex, ColumnIndex), v)
                Return v
            End Get
            Set(ByVal value As Object)
                values(CellKey(RowIndex, ColumnIndex)) = value
            End Set
        End Property

        ' Copies this sheet (name and cells) into Before's workbook, just ahead of Before.
        Public Sub Copy(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            Dim target As Worksheet = TryCast(If(Before, After), Worksheet)
            If target Is Nothing Then
                Throw New NotSupportedException("Excel is not available in this environment: cannot copy a sheet into a new workbook.")
            End If
            Dim copyOf As New Worksheet(target.owner, Name)
            For Each kv In values
                copyOf.values(kv.Key) = kv.Value
            Next
            Dim at As Integer = target.owner.items.IndexOf(target)
            target.owner.items.Insert(If(Before Is Nothing, at + 1, at), copyOf)
        End Sub

        ' The filled rows, each as its cells from column 1 to the last filled one.
        Friend Function Rows() As IEnumerable(Of Object())
            If values.Count = 0 Then Return Enumerable.Empty(Of Object())()
            Return Enumerable.Range(1, CInt(values.Keys.Max() >> 20)).Select(Function(r) Enumerable.Range(1, CInt(values.Keys.Where(Function(k) (k >> 20) = r).Select(Function(k) k And &HFFFFF).DefaultIfEmpty(0).Max())).Select(Function(c) Cells(r, c)).ToArray())
        End Function

        Private Shared Function CellKey(ByVal row As Integer, ByVal column As Integer) As Long
            If row < 1 OrElse column < 1 Then Throw New ArgumentOutOfRangeException("Cells", "Rows and columns start at 1.")
            Return CLng(row) << 20 Or column
        End Function
    End Class

End Namespace
