' Stand-in for Telerik's RadGrid columns, items and event arguments (commercial Telerik.Web.UI suite).
Imports System.Globalization
Imports System.Linq

Public MustInherit Class GridColumn
    Public Property UniqueName As String = String.Empty
    Public Property HeaderText As String = String.Empty
    Public ReadOnly Property HeaderStyle As New TableItemStyle
    Public Property Visible As Boolean = True
    ''' <summary>False renders the cells hidden; their text stays readable.</summary>
    Public Property Display As Boolean = True
    Public Property DataType As Type

    Friend MustOverride Sub FillCell(cell As TableCell, item As GridDataItem)

    Friend Shared Function Fmt(v As Object, format As String) As String
        If v Is Nothing OrElse IsDBNull(v) Then Return String.Empty
        If String.IsNullOrEmpty(format) Then Return Convert.ToString(v)
        Return String.Format(format, v)
    End Function
End Class

Public Class GridBoundColumn
    Inherits GridColumn
    Public Property DataField As String = String.Empty
    Public Property DataFormatString As String = String.Empty
    ''' <summary>False: the column gets an input when its row is in edit mode.</summary>
    Public Property [ReadOnly] As Boolean

    Friend Overrides Sub FillCell(cell As TableCell, item As GridDataItem)
        Dim v As Object = item.Value(DataField)
        If item.IsInEditMode AndAlso Not [ReadOnly] AndAlso DataField.Length > 0 Then
            cell.Controls.Add(New TextBox With {.ID = "e" & UniqueName, .Text = Fmt(v, DataFormatString)})
        Else
            cell.Text = Fmt(v, DataFormatString)
        End If
    End Sub

    ''' <summary>The value of the posted input of an edited cell.</summary>
    Friend Overridable Function Parse(posted As String) As Object
        Return posted
    End Function
End Class

Public Class GridCheckBoxColumn
    Inherits GridBoundColumn

    Friend Overrides Sub FillCell(cell As TableCell, item As GridDataItem)
        Dim v As Object = item.Value(DataField)
        cell.Controls.Add(New CheckBox With {.ID = "e" & UniqueName, .Checked = v IsNot Nothing AndAlso Not IsDBNull(v) AndAlso CBool(v), .Enabled = item.IsInEditMode AndAlso Not [ReadOnly]})
    End Sub

    Friend Overrides Function Parse(posted As String) As Object
        Return posted IsNot Nothing
    End Function
End Class

Public Class GridDateTimeColumn
    Inherits GridBoundColumn

    Friend Overrides Function Parse(posted As String) As Object
        Dim d As Date
        If Date.TryParseExact(posted, {"dd/MM/yyyy", "d/M/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d) OrElse Date.TryParse(posted, d) Then Return d
        Return Nothing
    End Function
End Class

Public Class GridNumericColumn
    Inherits GridBoundColumn

    Friend Overrides Sub FillCell(cell As TableCell, item As GridDataItem)
        MyBase.FillCell(cell, item)
        cell.HorizontalAlign = HorizontalAlign.Right
    End Sub

    Friend Overrides Function Parse(posted As String) As Object
        Dim d As Double
        If Double.TryParse(posted, d) Then Return d
        Return Nothing
    End Function
End Class

''' <summary>An Image as Controls(0), its URL from the first of DataImageUrlFields (hidden when empty).</summary>
Public Class GridImageColumn
    Inherits GridColumn
    Public Property DataImageUrlFields As String() = {}
    Public Property ImageAlign As ImageAlign
    Public Property ImageHeight As Unit
    Public Property ImageWidth As Unit

    Friend Overrides Sub FillCell(cell As TableCell, item As GridDataItem)
        Dim url As String = Fmt(item.Value(DataImageUrlFields(0)), Nothing)
        cell.Controls.Add(New Image With {.ImageUrl = url, .ImageAlign = ImageAlign, .Height = ImageHeight, .Width = ImageWidth, .Visible = url.Length > 0})
    End Sub
End Class

''' <summary>The row's selection box: a CheckBox as Controls(0), Checked = the row is selected.</summary>
Public Class GridClientSelectColumn
    Inherits GridColumn

    Friend Overrides Sub FillCell(cell As TableCell, item As GridDataItem)
        cell.Controls.Add(New SelBox(item) With {.ID = "s", .Checked = item.Selected})
    End Sub

    Private Class SelBox
        Inherits CheckBox
        Private ReadOnly _item As GridDataItem

        Public Sub New(item As GridDataItem)
            _item = item
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
        End Sub

        Protected Overrides Sub Render(writer As HtmlTextWriter)
            Dim g As RadGrid = _item.OwnerTableView.OwnerGrid
            writer.Write("<input type=""{0}"" name=""{1}$sel"" value=""{2}""{3}{4} />", If(g.AllowMultiRowSelection, "checkbox", "radio"), g.UniqueID,
                         HttpUtility.HtmlAttributeEncode(_item.Key), If(Checked, " checked=""checked""", ""), If(Enabled AndAlso g.Enabled, "", " disabled=""disabled"""))
        End Sub
    End Class
End Class

''' <summary>Edit link per row; Update and Cancel links on the row in edit mode.</summary>
Public Class GridEditCommandColumn
    Inherits GridColumn

    Friend Overrides Sub FillCell(cell As TableCell, item As GridDataItem)
        Dim g As RadGrid = item.OwnerTableView.OwnerGrid
        cell.Text = If(item.IsInEditMode, g.Link("Update:" & item.ItemIndex, "Update") & " " & g.Link("Cancel:" & item.ItemIndex, "Cancel"), g.Link("Edit:" & item.ItemIndex, "Edit"))
    End Sub
End Class

Public Class GridItem
    Inherits TableRow
    Implements INamingContainer

    Friend Sub New(owner As GridTableView, index As Integer, editing As Boolean)
        OwnerTableView = owner
        ItemIndex = index
        IsInEditMode = editing
    End Sub

    Public ReadOnly Property OwnerTableView As GridTableView
    Public ReadOnly Property ItemIndex As Integer
    Public ReadOnly Property IsInEditMode As Boolean
    Public Property Selected As Boolean
End Class

Public Class GridEditableItem
    Inherits GridItem
    Private ReadOnly _row As Object
    Friend ReadOnly CellsByName As New Dictionary(Of String, TableCell)
    Friend ReadOnly Key As String

    Friend Sub New(owner As GridTableView, row As Object, index As Integer, editing As Boolean)
        MyBase.New(owner, index, editing)
        _row = row
        Key = If(owner.DataKeyNames.Length = 0, index.ToString, String.Join("|", owner.DataKeyNames.Select(Function(k) Convert.ToString(Value(k)))))
    End Sub

    ''' <summary>The cell of the column with this UniqueName.</summary>
    Default Public ReadOnly Property Item(uniqueName As String) As TableCell
        Get
            Return CellsByName(uniqueName)
        End Get
    End Property

    Friend Function Value(field As String) As Object
        If String.IsNullOrEmpty(field) Then Return Nothing
        Return DataBinder.GetPropertyValue(_row, field)
    End Function

    Public Function GetDataKeyValue(keyName As String) As Object
        If Array.IndexOf(OwnerTableView.DataKeyNames, keyName) < 0 Then Return Nothing
        Return Value(keyName)
    End Function

    ''' <summary>DataField -> value: the posted input of each editable column in edit mode, else the bound value.</summary>
    Public Sub ExtractValues(newValues As IDictionary)
        For Each c As GridBoundColumn In OwnerTableView.Columns.OfType(Of GridBoundColumn)().Where(Function(x) x.DataField.Length > 0)
            Dim v As Object
            If IsInEditMode AndAlso Not c.ReadOnly Then
                v = c.Parse(Page.Request.Form(Me(c.UniqueName).Controls(0).UniqueID))
            Else
                v = Value(c.DataField)
            End If
            newValues(c.DataField) = If(IsDBNull(v), Nothing, v)
        Next
    End Sub
End Class

Public Class GridDataItem
    Inherits GridEditableItem

    Friend Sub New(owner As GridTableView, row As Object, index As Integer, editing As Boolean)
        MyBase.New(owner, row, index, editing)
    End Sub
End Class

''' <summary>
''' Carries nothing here; the Telerik arguments also tell the RebindReason.
''' </summary>
Public Class GridNeedDataSourceEventArgs
    Inherits EventArgs
End Class

Public Class GridItemEventArgs
    Inherits EventArgs
    Public Sub New(item As GridItem)
        Me.Item = item
    End Sub
    Public ReadOnly Property Item As GridItem
End Class

''' <summary>
''' Only the item is carried here; the Telerik arguments also give CommandName, CommandArgument and
''' a settable Canceled.
''' </summary>
Public Class GridCommandEventArgs
    Inherits GridItemEventArgs
    Public Sub New(item As GridItem)
        MyBase.New(item)
    End Sub
End Class

Public Class GridDetailTableDataBindEventArgs
    Inherits EventArgs
    Public Sub New(detailTableView As GridTableView)
        Me.DetailTableView = detailTableView
    End Sub
    Public ReadOnly Property DetailTableView As GridTableView
End Class

Public Class GridPageChangedEventArgs
    Inherits EventArgs
    Public Sub New(newPageIndex As Integer)
        Me.NewPageIndex = newPageIndex
    End Sub
    ''' <summary>0-based.</summary>
    Public ReadOnly Property NewPageIndex As Integer
End Class

''' <summary>The grid never raises InfrastructureExporting (the pages export through TPTelerikWebCode.Exports).</summary>
Public Class GridInfrastructureExportingEventArgs
    Inherits EventArgs
    Public ReadOnly Property ExportStructure As New ExportInfrastructure.ExportStructure
End Class

Namespace ExportInfrastructure
    Public Class ExportStructure
        Public ReadOnly Property Tables As New List(Of Table)
    End Class

    Public Class Table
        Public ReadOnly Property Columns As New List(Of Column)
    End Class

    Public Class Column
        Public ReadOnly Property Cells As New List(Of Cell)
    End Class

    Public Class Cell
        Public Property Format As String
    End Class
End Namespace
