' Stand-in for Telerik's RadGrid (commercial Telerik.Web.UI suite): plain server controls, full postbacks, no AJAX.
' Client: <table id=ClientID>; data rows <tr data-key="key"> (key = DataKeyNames values joined by "|", the row index when none); selection inputs (checkbox, radio when single select) named UniqueID & "$sel", value = key.
' Postbacks: __doPostBack(UniqueID, "Page:n" (0-based) | "Expand:key" | "Edit:i" | "Update:i" | "Cancel:i"); an edited cell's input is named <row UniqueID>$e<column UniqueName>.
' Classes: rgHeader, rgRow, rgDetailRow (holds the detail <table class="rgDetailTable">), rgNoRecords, rgPager.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports System.Data
Imports System.Linq

<ParseChildren(True), PersistChildren(False)>
Public Class RadGrid
    Inherits WebControl
    Implements INamingContainer, IPostBackEventHandler

    Private ReadOnly _master As GridTableView
    Private ReadOnly _items As New List(Of GridDataItem)
    Private _bound As Boolean
    Private _usePosted As Boolean = True

    Public Event NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs)
    Public Event ItemDataBound(sender As Object, e As GridItemEventArgs)
    Public Event DetailTableDataBind(sender As Object, e As GridDetailTableDataBindEventArgs)
    Public Event PageIndexChanged(sender As Object, e As GridPageChangedEventArgs)
    Public Event UpdateCommand(sender As Object, e As GridCommandEventArgs)
    ''' <summary>
    ''' This stub never raises InfrastructureExporting and has no export method, unlike Telerik's
    ''' RadGrid, which raises it while the grid is exported to Xlsx.
    ''' </summary>
    Public Event InfrastructureExporting(sender As Object, e As GridInfrastructureExportingEventArgs)

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Table)
        _master = New GridTableView With {.OwnerGrid = Me}
        CssClass = "RadGrid"
    End Sub

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property MasterTableView As GridTableView
        Get
            Return _master
        End Get
    End Property

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property ClientSettings As New GridClientSettings

    Public Property AllowMultiRowSelection As Boolean

    Public Property AllowPaging As Boolean
        Get
            Return _master.AllowPaging
        End Get
        Set(value As Boolean)
            _master.AllowPaging = value
        End Set
    End Property

    Public Property AllowCustomPaging As Boolean
        Get
            Return _master.AllowCustomPaging
        End Get
        Set(value As Boolean)
            _master.AllowCustomPaging = value
        End Set
    End Property

    Public Property PageSize As Integer
        Get
            Return _master.PageSize
        End Get
        Set(value As Integer)
            _master.PageSize = value
        End Set
    End Property

    Public Property VirtualItemCount As Integer
        Get
            Return _master.VirtualItemCount
        End Get
        Set(value As Integer)
            _master.VirtualItemCount = value
        End Set
    End Property

    Public Property DataSource As Object
        Get
            Return _master.DataSource
        End Get
        Set(value As Object)
            _master.DataSource = value
        End Set
    End Property

    Public Property CurrentPageIndex As Integer
        Get
            Return If(ViewState("cpi"), 0)
        End Get
        Set(value As Integer)
            ViewState("cpi") = value
        End Set
    End Property

    Private Property EditIndex As Integer
        Get
            Return If(ViewState("ei"), -1)
        End Get
        Set(value As Integer)
            ViewState("ei") = value
        End Set
    End Property

    Private ReadOnly Property Expanded As List(Of String)
        Get
            Return New List(Of String)(If(CType(ViewState("ex"), String()), {}))
        End Get
    End Property

    ''' <summary>The master table's rows of the current page (bound on first use in the request).</summary>
    Public ReadOnly Property Items As List(Of GridDataItem)
        Get
            EnsureBound()
            Return New List(Of GridDataItem)(_items)
        End Get
    End Property

    Public ReadOnly Property SelectedItems As List(Of GridDataItem)
        Get
            EnsureBound()
            Return _items.FindAll(Function(i) i.Selected)
        End Get
    End Property

    ''' <summary>NeedDataSource is raised again before the rows are next used; the posted selection is dropped.</summary>
    Public Sub Rebind()
        _bound = False
        _usePosted = False
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        EnsureBound()
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        Dim p As Integer = eventArgument.IndexOf(":"c)
        Dim arg As String = eventArgument.Substring(p + 1)
        Select Case eventArgument.Substring(0, p)
            Case "Page"
                RaiseEvent PageIndexChanged(Me, New GridPageChangedEventArgs(CInt(arg)))
                CurrentPageIndex = CInt(arg)
                Rebind()
            Case "Expand"
                Dim ex As List(Of String) = Expanded
                If Not ex.Remove(arg) Then ex.Add(arg)
                ViewState("ex") = ex.ToArray
                _bound = False
            Case "Edit"
                EditIndex = CInt(arg)
                Rebind()
            Case "Cancel"
                EditIndex = -1
                Rebind()
            Case "Update"
                EnsureBound()
                RaiseEvent UpdateCommand(Me, New GridCommandEventArgs(_items(CInt(arg))))
                EditIndex = -1
                Rebind()
        End Select
    End Sub

    Private Sub EnsureBound()
        If _bound Then Return
        _bound = True
        Controls.Clear()
        _items.Clear()
        Dim posted As String() = Nothing
        If _usePosted AndAlso Page IsNot Nothing AndAlso Page.IsPostBack Then posted = Page.Request.Form.GetValues(UniqueID & "$sel")
        RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)
        Dim rows As List(Of Object) = RowsOf(_master.DataSource)
        Dim pages As Integer = 1
        If AllowPaging Then pages = Math.Max(1, CInt(Math.Ceiling(If(AllowCustomPaging, VirtualItemCount, rows.Count) / PageSize)))
        If CurrentPageIndex >= pages Then CurrentPageIndex = pages - 1
        If AllowPaging AndAlso Not AllowCustomPaging Then rows = rows.Skip(CurrentPageIndex * PageSize).Take(PageSize).ToList
        Dim span As Integer = BuildTable(_master, rows, Controls, "r", posted)
        If pages > 1 Then
            Dim first As Integer = Math.Max(0, Math.Min(CurrentPageIndex - 5, pages - 10))
            Dim last As Integer = Math.Min(pages - 1, first + 9)
            Dim sb As New Text.StringBuilder
            If first > 0 Then sb.Append(Link("Page:0", "&laquo;")).Append(" ")
            For n As Integer = first To last
                sb.Append(If(n = CurrentPageIndex, "<b>" & (n + 1) & "</b>", Link("Page:" & n, (n + 1).ToString))).Append(" ")
            Next
            If last < pages - 1 Then sb.Append(Link("Page:" & (pages - 1), "&raquo;"))
            AddRow(Controls, "rgPager", sb.ToString, span)
        End If
    End Sub

    ''' <summary>Adds header, rows (with their expanded detail tables) or the no-records row; returns the column count.</summary>
    Private Function BuildTable(tv As GridTableView, rows As List(Of Object), target As ControlCollection, prefix As String, posted As String()) As Integer
        Dim isMaster As Boolean = tv Is _master
        Dim cols As New List(Of GridColumn)(tv.Columns)
        ' Here AllowRowSelect alone inserts a GridClientSelectColumn at the front of the master
        ' columns, unlike Telerik, where AllowRowSelect only lets rows be selected by clicking and
        ' check boxes appear only when a GridClientSelectColumn is declared.
        If isMaster AndAlso ClientSettings.Selecting.AllowRowSelect AndAlso Not cols.Exists(Function(c) TypeOf c Is GridClientSelectColumn) Then cols.Insert(0, New GridClientSelectColumn)
        Dim expand As Boolean = isMaster AndAlso tv.DetailTables.Count > 0
        Dim ex As List(Of String) = Expanded
        Dim hdr As New TableRow With {.CssClass = "rgHeader", .EnableViewState = False}
        If expand Then hdr.Cells.Add(New TableHeaderCell)
        For Each c As GridColumn In cols
            hdr.Cells.Add(Shape(New TableHeaderCell With {.Text = c.HeaderText, .Width = c.HeaderStyle.Width}, c))
        Next
        target.Add(hdr)
        Dim span As Integer = hdr.Cells.Count
        For i As Integer = 0 To rows.Count - 1
            Dim item As New GridDataItem(tv, rows(i), i, isMaster AndAlso i = EditIndex) With {.ID = prefix & i, .CssClass = "rgRow", .EnableViewState = False}
            item.Selected = posted IsNot Nothing AndAlso Array.IndexOf(posted, item.Key) >= 0
            item.Attributes("data-key") = item.Key
            target.Add(item)
            Dim open As Boolean = expand AndAlso ex.Contains(item.Key)
            If expand Then item.Cells.Add(New TableCell With {.Text = Link("Expand:" & item.Key, If(open, "-", "+"))})
            For Each c As GridColumn In cols
                Dim cell As TableCell = Shape(New TableCell, c)
                item.Cells.Add(cell)
                item.CellsByName(c.UniqueName) = cell
                c.FillCell(cell, item)
            Next
            If isMaster Then _items.Add(item)
            RaiseEvent ItemDataBound(Me, New GridItemEventArgs(item))
            If open Then
                For Each dt As GridTableView In tv.DetailTables
                    dt.ParentItem = item
                    dt.DataSource = Nothing
                    RaiseEvent DetailTableDataBind(Me, New GridDetailTableDataBindEventArgs(dt))
                    Dim t As New Table With {.CssClass = "rgDetailTable"}
                    Dim tr As TableRow = AddRow(target, "rgDetailRow", String.Empty, span - 1)
                    tr.Cells.AddAt(0, New TableCell)
                    tr.Cells(1).Controls.Add(t)
                    BuildTable(dt, RowsOf(dt.DataSource), t.Controls, prefix & i & "_", Nothing)
                Next
            End If
        Next
        If rows.Count = 0 Then AddRow(target, "rgNoRecords", If(isMaster, tv.NoMasterRecordsText, tv.NoDetailRecordsText), span)
        Return span
    End Function

    Private Shared Function AddRow(target As ControlCollection, css As String, text As String, span As Integer) As TableRow
        Dim tr As New TableRow With {.CssClass = css, .EnableViewState = False}
        tr.Cells.Add(New TableCell With {.Text = text, .ColumnSpan = span})
        target.Add(tr)
        Return tr
    End Function

    Private Shared Function Shape(cell As TableCell, c As GridColumn) As TableCell
        If Not c.Display Then cell.Style("display") = "none"
        cell.Visible = c.Visible
        Return cell
    End Function

    Private Shared Function RowsOf(ds As Object) As List(Of Object)
        If TypeOf ds Is DataTable Then ds = CType(ds, DataTable).DefaultView
        If ds Is Nothing Then Return New List(Of Object)
        Return CType(ds, IEnumerable).Cast(Of Object).ToList
    End Function

    ''' <summary>A link posting the grid back with the argument (plain text when the grid is disabled).</summary>
    Friend Function Link(arg As String, text As String) As String
        If Not Enabled Then Return text
        Return String.Format("<a href=""{0}"">{1}</a>", Page.ClientScript.GetPostBackClientHyperlink(Me, arg), text)
    End Function
End Class

<ParseChildren(True), PersistChildren(False)>
Public Class GridTableView
    Private ReadOnly _details As GridTableViewCollection

    Public Sub New()
        _details = New GridTableViewCollection(Me)
    End Sub

    Public Property OwnerGrid As RadGrid
    Public Property Name As String = String.Empty
    <TypeConverter(GetType(StringArrayConverter))>
    Public Property DataKeyNames As String() = {}
    Public Property DataSource As Object
    Public Property AllowPaging As Boolean
    Public Property AllowCustomPaging As Boolean
    Public Property PageSize As Integer = 10
    Public Property VirtualItemCount As Integer
    Public Property NoMasterRecordsText As String = "No records to display."
    Public Property NoDetailRecordsText As String = "No child records to display."
    ''' <summary>The master row whose detail table is being bound.</summary>
    Public Property ParentItem As GridDataItem
    Public ReadOnly Property Columns As New List(Of GridColumn)

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property DetailTables As GridTableViewCollection
        Get
            Return _details
        End Get
    End Property
End Class

Public Class GridTableViewCollection
    Inherits Collection(Of GridTableView)
    Private ReadOnly _owner As GridTableView

    Friend Sub New(owner As GridTableView)
        _owner = owner
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As GridTableView)
        item.OwnerGrid = _owner.OwnerGrid
        MyBase.InsertItem(index, item)
    End Sub
End Class

<ParseChildren(True), PersistChildren(False)>
Public Class GridClientSettings
    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Resizing As New GridResizing
    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Selecting As New GridSelecting
End Class

''' <summary>Kept for the callers; columns are not resizable on the client.</summary>
Public Class GridResizing
    Public Property AllowColumnResize As Boolean
    Public Property AllowRowResize As Boolean
    Public Property ResizeGridOnColumnResize As Boolean
    Public Property ClipCellContentOnResize As Boolean
    Public Property EnableRealTimeResize As Boolean
    Public Property AllowResizeToFit As Boolean
End Class

Public Class GridSelecting
    ''' <summary>Adds a selection box to each master row.</summary>
    Public Property AllowRowSelect As Boolean
End Class
