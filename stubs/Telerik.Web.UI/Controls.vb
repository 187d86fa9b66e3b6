' Stand-in for the commercial Telerik.Web.UI suite (controls other than the grid): plain Web Forms controls, full postbacks, no AJAX.
' Markup: <telerik:RadComboBox><Items><telerik:RadComboBoxItem Text Value /></Items> (AppendDataBoundItems keeps them on DataBind);
' <telerik:RadToolBar OnClientButtonClicking="fn"><Items><telerik:RadToolBarButton Value Text IsSeparator /></Items>;
' <telerik:RadWindow Title Width Height Modal VisibleOnPageLoad NavigateUrl OnClientClose="fn"><ContentTemplate>…</ContentTemplate>;
' <telerik:RadButton AutoPostBack="false" OnClientClicking="fn" OnClientClicked="fn" />;
' <telerik:RadTileList><Groups><telerik:TileGroup><telerik:RadContentTemplateTile NavigateUrl><ContentTemplate>… (a tile is a link).
' Template controls are page fields (instantiated without a naming container). RadScriptManager, RadAjaxManager,
' RadAjaxLoadingPanel render nothing; RadCodeBlock renders its content. A combo with no choice made selects its first item.
' Client: $find(windowClientID) gives show(), close(), setUrl(url), set_title(t), setSize(w, h); a page in a window's frame
' reaches it as frameElement.radWindow (once shown by script). Handlers named in OnClient* are global functions called as fn(sender, args):
' args.set_cancel(true) stops the postback; toolbar args.get_item().get_value()/get_text(); sender is the DOM element.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Collections.ObjectModel

Friend Module RadScript
    Private Const Js As String = "<style>.rw{position:fixed;left:50%;top:50%;transform:translate(-50%,-50%);background:#fff;border:1px solid #789;box-shadow:0 4px 18px rgba(0,0,0,.4);z-index:9001;max-width:98vw;max-height:98vh}" &
        ".rwT{background:#2d5f8b;color:#fff;padding:4px 8px;font-weight:bold;height:18px}.rwT a{float:right;color:#fff;text-decoration:none}" &
        ".rwC{padding:6px;overflow:auto;box-sizing:border-box;height:calc(100% - 26px)}.rwC iframe{width:100%;height:100%;border:0}" &
        ".rwM{position:fixed;left:0;top:0;right:0;bottom:0;background:rgba(0,0,0,.35);z-index:9000}" &
        ".rtb a{display:inline-block;padding:4px 8px;color:#123;text-decoration:none}.rtb a img{vertical-align:middle;margin-right:4px}.rtb .rtbD{opacity:.5}" &
        ".rtbS{display:inline-block;width:1px;height:20px;background:#999;vertical-align:middle}.rtlT{display:inline-block;margin:6px;vertical-align:top;text-decoration:none}</style>" &
        "<script>var Rad={z:9001,f:function(n,s,a){if(n&&window[n])window[n](s,a)}," &
        "A:function(i){this.c=false;this.i=i},W:function(e){this.e=e;this.m=document.getElementById(e.id+'_m')}," &
        "b:function(e,ci,cd,ap){var a=new Rad.A(e);Rad.f(ci,e,a);if(!a.c)Rad.f(cd,e,a);return ap&&!a.c}," &
        "t:function(e,n,v,x){var a=new Rad.A({get_value:function(){return v},get_text:function(){return x}});Rad.f(n,e,a);return!a.c}};" &
        "Rad.A.prototype={set_cancel:function(c){this.c=c},get_cancel:function(){return this.c},get_item:function(){return this.i}};" &
        "Rad.W.prototype={fr:function(){return this.e.getElementsByTagName('iframe')[0]}," &
        "show:function(){var f=this.fr();if(f){f.radWindow=this;if(!f.getAttribute('src'))f.src=f.getAttribute('data-src')}" &
        "if(this.m){this.m.style.zIndex=++Rad.z;this.m.style.display='block'}this.e.style.zIndex=++Rad.z;this.e.style.display='block'}," &
        "close:function(){this.e.style.display='none';if(this.m)this.m.style.display='none';Rad.f(this.e.getAttribute('data-onclose'),this,{})}," &
        "setUrl:function(u){this.fr().src=u},set_title:function(t){this.e.firstChild.firstChild.textContent=t}," &
        "setSize:function(w,h){this.e.style.width=w+'px';this.e.style.height=h+'px'}};" &
        "function $find(id){var e=document.getElementById(id);if(e&&!e.radWindow&&e.getAttribute('data-rad')=='w')e.radWindow=new Rad.W(e);return e&&(e.radWindow||e)}</script>"

    Friend Sub Register(p As Page)
        p.ClientScript.RegisterClientScriptBlock(GetType(RadScript), "rad", Js, False)
    End Sub

    Friend Function Enc(s As String) As String
        Return HttpUtility.HtmlAttributeEncode(s)
    End Function
End Module

''' <summary>A collection whose items are also child controls of its owner (so they keep their view state).</summary>
Public Class RadItemCollection(Of T As Control)
    Inherits Collection(Of T)
    Private ReadOnly _owner As Control

    Friend Sub New(owner As Control)
        _owner = owner
    End Sub

    Protected Overrides Sub InsertItem(index As Integer, item As T)
        MyBase.InsertItem(index, item)
        _owner.Controls.Add(item)
    End Sub
End Class

Public Class RadLabel
    Inherits Label
End Class

Public Class RadTextBox
    Inherits TextBox

    Public Property Label As String
        Get
            Return CStr(ViewState("Label"))
        End Get
        Set(value As String)
            ViewState("Label") = value
        End Set
    End Property

    Protected Overrides Sub Render(w As HtmlTextWriter)
        If Not String.IsNullOrEmpty(Label) Then w.Write("<label for=""{0}"" class=""riLabel"">{1}</label> ", ClientID, Label)
        MyBase.Render(w)
    End Sub
End Class

Public Class RadNumericTextBox
    Inherits TextBox

    Public Property Value As Double?
        Get
            Dim d As Double
            If Double.TryParse(Text.Trim.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            Return Nothing
        End Get
        Set(v As Double?)
            Text = If(v.HasValue, v.Value.ToString(CultureInfo.InvariantCulture), "")
        End Set
    End Property
End Class

''' <summary>A date box (HTML date input); the posted text may be yyyy-MM-dd or dd/MM/yyyy.</summary>
Public Class RadDatePicker
    Inherits WebControl
    Implements IPostBackDataHandler

    Public Property SelectedDate As Date?
        Get
            Return CType(ViewState("SelectedDate"), Date?)
        End Get
        Set(value As Date?)
            ViewState("SelectedDate") = value
        End Set
    End Property

    Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.Input
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(w As HtmlTextWriter)
        w.AddAttribute(HtmlTextWriterAttribute.Type, "date")
        w.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        w.AddAttribute(HtmlTextWriterAttribute.Value, If(SelectedDate.HasValue, SelectedDate.Value.ToString("yyyy-MM-dd"), ""))
        MyBase.AddAttributesToRender(w)
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim d As Date
        ' Text that matches none of the three formats clears SelectedDate to Nothing. LoadPostData
        ' always returns False and the class has no change event, unlike the Telerik
        ' RadDatePicker, which raises SelectedDateChanged when the posted date differs.
        SelectedDate = If(Date.TryParseExact(postCollection(postDataKey).Trim, {"yyyy-MM-dd", "dd/MM/yyyy", "d/M/yyyy"}, CultureInfo.InvariantCulture, DateTimeStyles.None, d), d, CType(Nothing, Date?))
        Return False
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
    End Sub
End Class

''' <summary>A button posting back (Click); AutoPostBack false or OnClientClicking's set_cancel(true) keeps it on the client.</summary>
Public Class RadButton
    Inherits Button

    Public Property AutoPostBack As Boolean = True
    Public Property OnClientClicking As String
    Public Property OnClientClicked As String

    Public Sub New()
        UseSubmitBehavior = False
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        If AutoPostBack AndAlso String.IsNullOrEmpty(OnClientClicking & OnClientClicked) Then Return
        OnClientClick = String.Format("if(!Rad.b(this,'{0}','{1}',{2}))return false", OnClientClicking, OnClientClicked, If(AutoPostBack, "true", "false"))
        RadScript.Register(Page)
    End Sub
End Class

''' <summary>
''' Items here are plain objects, not controls, so they carry no attributes or view state of their
''' own, unlike the Telerik RadComboBoxItem, which is a control item. RadComboBox keeps them across
''' postbacks only through the Text/Value pairs it saves itself.
''' </summary>
Public Class RadComboBoxItem
    Public Property Text As String = ""
    Public Property Value As String = ""

    Public Sub New()
    End Sub

    Public Sub New(text As String, value As String)
        Me.Text = text
        Me.Value = value
    End Sub
End Class

Public Class RadComboBoxSelectedIndexChangedEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' Only the newly selected Value is carried; the Telerik arguments also give Text, OldText and
    ''' OldValue.
    ''' </summary>
    Public ReadOnly Property Value As String

    Public Sub New(value As String)
        Me.Value = value
    End Sub
End Class

''' <summary>A drop-down list (HTML select); its items are kept in view state.</summary>
<ParseChildren(True), PersistChildren(False)>
Public Class RadComboBox
    Inherits WebControl
    Implements IPostBackDataHandler

    Private ReadOnly _items As New List(Of RadComboBoxItem)
    Public Property DataSource As Object
    Public Property DataTextField As String
    Public Property DataValueField As String
    Public Property AppendDataBoundItems As Boolean
    Public Property AutoPostBack As Boolean
    Public Event SelectedIndexChanged(sender As Object, e As RadComboBoxSelectedIndexChangedEventArgs)

    ''' <summary>
    ''' A plain List, so it has no FindItemByValue or FindItemByText as the Telerik
    ''' RadComboBoxItemCollection has; look items up with FindIndex, or set SelectedValue.
    ''' </summary>
    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Items As List(Of RadComboBoxItem)
        Get
            Return _items
        End Get
    End Property

    Public Property SelectedIndex As Integer
        Get
            Dim i As Integer = If(ViewState("SelectedIndex"), -1)
            Return If(i >= 0 AndAlso i < _items.Count, i, If(_items.Count > 0, 0, -1))
        End Get
        Set(value As Integer)
            ViewState("SelectedIndex") = value
        End Set
    End Property

    Public Property SelectedValue As String
        Get
            Return If(SelectedIndex < 0, "", _items(SelectedIndex).Value)
        End Get
        Set(value As String)
            SelectedIndex = _items.FindIndex(Function(i) i.Value = value)
        End Set
    End Property

    Public Sub ClearSelection()
        SelectedIndex = -1
    End Sub

    Protected Overridable Function ItemText(row As Object) As String
        Return DataBinder.GetPropertyValue(row, DataTextField, Nothing)
    End Function

    Public Overrides Sub DataBind()
        If Not AppendDataBoundItems Then _items.Clear()
        Dim src As Object = If(TypeOf DataSource Is IListSource, CType(DataSource, IListSource).GetList(), DataSource)
        For Each row As Object In CType(src, IEnumerable)
            _items.Add(New RadComboBoxItem(ItemText(row), DataBinder.GetPropertyValue(row, DataValueField, Nothing)))
        Next
        SelectedIndex = -1
    End Sub

    Protected Overrides Function SaveViewState() As Object
        Dim a As New List(Of String)
        For Each i As RadComboBoxItem In _items
            a.Add(i.Text)
            a.Add(i.Value)
        Next
        ViewState("Items") = a.ToArray
        Return MyBase.SaveViewState()
    End Function

    Protected Overrides Sub LoadViewState(state As Object)
        MyBase.LoadViewState(state)
        Dim a As String() = CType(ViewState("Items"), String())
        If a Is Nothing Then Return
        _items.Clear()
        For i As Integer = 0 To a.Length - 2 Step 2
            _items.Add(New RadComboBoxItem(a(i), a(i + 1)))
        Next
    End Sub

    Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
        Get
            Return HtmlTextWriterTag.Select
        End Get
    End Property

    Protected Overrides Sub AddAttributesToRender(w As HtmlTextWriter)
        w.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
        If AutoPostBack Then w.AddAttribute(HtmlTextWriterAttribute.Onchange, Page.ClientScript.GetPostBackEventReference(Me, ""))
        MyBase.AddAttributesToRender(w)
    End Sub

    Protected Overrides Sub RenderContents(w As HtmlTextWriter)
        Dim s As Integer = SelectedIndex
        For i As Integer = 0 To _items.Count - 1
            w.Write("<option value=""{0}""{1}>{2}</option>", Enc(_items(i).Value), If(i = s, " selected=""selected""", ""), HttpUtility.HtmlEncode(_items(i).Text))
        Next
    End Sub

    Public Function LoadPostData(postDataKey As String, postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
        Dim i As Integer = _items.FindIndex(Function(x) x.Value = postCollection(postDataKey))
        If i < 0 OrElse i = SelectedIndex Then Return False
        SelectedIndex = i
        Return True
    End Function

    Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        RaiseEvent SelectedIndexChanged(Me, New RadComboBoxSelectedIndexChangedEventArgs(SelectedValue))
    End Sub
End Class

Public Class MultiColumnComboBoxColumn
    Public Property Field As String
    Public Property Title As String
    Public Property Width As String
End Class

''' <summary>A drop-down list whose choices show the columns' fields; the first choice is empty (Value "").</summary>
Public Class RadMultiColumnComboBox
    Inherits RadComboBox

    Public ReadOnly Property ColumnsCollection As New List(Of MultiColumnComboBoxColumn)
    ''' <summary>The fields the user's typing would filter on; a plain list has no typing.</summary>
    Public Property FilterFields As String

    Public ReadOnly Property Value As String
        Get
            Return SelectedValue
        End Get
    End Property

    Protected Overrides Function ItemText(row As Object) As String
        If ColumnsCollection.Count = 0 Then Return MyBase.ItemText(row)
        Return String.Join(" - ", ColumnsCollection.ConvertAll(Function(c) DataBinder.GetPropertyValue(row, c.Field, Nothing)))
    End Function

    Public Overrides Sub DataBind()
        MyBase.DataBind()
        Items.Insert(0, New RadComboBoxItem())
    End Sub
End Class

''' <summary>A box over the page, hidden until shown by script ($find(id).show()) or by VisibleOnPageLoad (kept in view state).</summary>
<ParseChildren(True), PersistChildren(False)>
Public Class RadWindow
    Inherits WebControl

    <PersistenceMode(PersistenceMode.InnerProperty), TemplateInstance(TemplateInstance.Single), Browsable(False)>
    Public Property ContentTemplate As ITemplate
    Public Property Modal As Boolean
    Public Property OnClientClose As String

    Public Property Title As String
        Get
            Return CStr(ViewState("Title"))
        End Get
        Set(value As String)
            ViewState("Title") = value
        End Set
    End Property

    Public Property NavigateUrl As String
        Get
            Return CStr(ViewState("NavigateUrl"))
        End Get
        Set(value As String)
            ViewState("NavigateUrl") = value
        End Set
    End Property

    Public Property VisibleOnPageLoad As Boolean
        Get
            Return CBool(If(ViewState("VisibleOnPageLoad"), False))
        End Get
        Set(value As Boolean)
            ViewState("VisibleOnPageLoad") = value
        End Set
    End Property

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        If ContentTemplate Is Nothing Then Return
        Dim c As New Control
        ContentTemplate.InstantiateIn(c)
        Controls.Add(c)
    End Sub

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        RadScript.Register(Page)
    End Sub

    Protected Overrides Sub Render(w As HtmlTextWriter)
        Dim disp As String = If(VisibleOnPageLoad, "block", "none")
        If Modal Then w.Write("<div id=""{0}_m"" class=""rwM"" style=""display:{1}""></div>", ClientID, disp)
        w.Write("<div id=""{0}"" data-rad=""w"" data-onclose=""{1}"" class=""rw"" style=""display:{2};width:{3};height:{4}""><div class=""rwT""><span>{5}</span><a href=""#"" onclick=""$find('{0}').close();return false"">&#215;</a></div><div class=""rwC"">",
                ClientID, Enc(OnClientClose), disp, Width, Height, HttpUtility.HtmlEncode(Title))
        If String.IsNullOrEmpty(NavigateUrl) Then
            RenderChildren(w)
        Else
            w.Write("<iframe {0}=""{1}""></iframe>", If(VisibleOnPageLoad, "src", "data-src"), Enc(ResolveUrl(NavigateUrl)))
        End If
        w.Write("</div></div>")
    End Sub
End Class

Public Class ControlItem
    Inherits WebControl

    Public Property Text As String
        Get
            Return CStr(ViewState("Text"))
        End Get
        Set(value As String)
            ViewState("Text") = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return CStr(ViewState("Value"))
        End Get
        Set(value As String)
            ViewState("Value") = value
        End Set
    End Property
End Class

Public Class RadToolBarItem
    Inherits ControlItem
End Class

Public Class RadToolBarButton
    Inherits RadToolBarItem
    Public Property IsSeparator As Boolean
End Class

Public Class RadToolBarItemCollection
    Inherits RadItemCollection(Of RadToolBarItem)

    Friend Sub New(owner As Control)
        MyBase.New(owner)
    End Sub

    Public Function FindItemByValue(value As String) As RadToolBarItem
        For Each i As RadToolBarItem In Me
            If i.Value = value Then Return i
        Next
        Return Nothing
    End Function
End Class

Public Class RadToolBarEventArgs
    Inherits EventArgs
    Public ReadOnly Property Item As RadToolBarItem

    Public Sub New(item As RadToolBarItem)
        Me.Item = item
    End Sub
End Class

''' <summary>A row of links; a click runs OnClientButtonClicking, then posts back raising ButtonClick unless cancelled.</summary>
<ParseChildren(True), PersistChildren(False)>
Public Class RadToolBar
    Inherits WebControl
    Implements IPostBackEventHandler

    Private _items As RadToolBarItemCollection
    Public Property OnClientButtonClicking As String
    Public Event ButtonClick(sender As Object, e As RadToolBarEventArgs)

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Items As RadToolBarItemCollection
        Get
            If _items Is Nothing Then _items = New RadToolBarItemCollection(Me)
            Return _items
        End Get
    End Property

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        RadScript.Register(Page)
    End Sub

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<div id=""{0}"" class=""rtb"">", ClientID)
        For i As Integer = 0 To Items.Count - 1
            Dim b As RadToolBarButton = TryCast(Items(i), RadToolBarButton)
            If b IsNot Nothing AndAlso b.IsSeparator Then
                w.Write("<span class=""rtbS""></span>")
                Continue For
            End If
            Dim click As String = "return false"
            If IsEnabled Then click = String.Format("if(Rad.t(this,'{0}','{1}','{2}')){3};return false", OnClientButtonClicking,
                HttpUtility.JavaScriptStringEncode(Items(i).Value), HttpUtility.JavaScriptStringEncode(Items(i).Text), Page.ClientScript.GetPostBackEventReference(Me, i.ToString))
            w.Write("<a href=""#"" class=""{0}"" onclick=""{1}"">{2}</a>", If(IsEnabled, "rtbB", "rtbB rtbD"), Enc(click), Items(i).Text)
        Next
        w.Write("</div>")
    End Sub

    Public Sub RaisePostBackEvent(eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
        RaiseEvent ButtonClick(Me, New RadToolBarEventArgs(Items(Integer.Parse(eventArgument))))
    End Sub
End Class

''' <summary>A tile: a link to NavigateUrl showing the ContentTemplate.</summary>
<ParseChildren(True), PersistChildren(False)>
Public Class RadContentTemplateTile
    Inherits WebControl

    <PersistenceMode(PersistenceMode.InnerProperty), TemplateInstance(TemplateInstance.Single), Browsable(False)>
    Public Property ContentTemplate As ITemplate
    Public Property NavigateUrl As String

    Protected Overrides Sub OnInit(e As EventArgs)
        MyBase.OnInit(e)
        If ContentTemplate Is Nothing Then Return
        Dim c As New Control
        ContentTemplate.InstantiateIn(c)
        Controls.Add(c)
    End Sub

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<a id=""{0}"" class=""rtlT"" href=""{1}"">", ClientID, Enc(ResolveUrl(NavigateUrl)))
        RenderChildren(w)
        w.Write("</a>")
    End Sub
End Class

<ParseChildren(True, "Tiles"), PersistChildren(False)>
Public Class TileGroup
    Inherits Control
    Private _tiles As RadItemCollection(Of RadContentTemplateTile)

    <PersistenceMode(PersistenceMode.InnerDefaultProperty)>
    Public ReadOnly Property Tiles As RadItemCollection(Of RadContentTemplateTile)
        Get
            If _tiles Is Nothing Then _tiles = New RadItemCollection(Of RadContentTemplateTile)(Me)
            Return _tiles
        End Get
    End Property

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<div class=""rtlG"">")
        RenderChildren(w)
        w.Write("</div>")
    End Sub
End Class

<ParseChildren(True), PersistChildren(False)>
Public Class RadTileList
    Inherits WebControl
    Private _groups As RadItemCollection(Of TileGroup)

    <PersistenceMode(PersistenceMode.InnerProperty)>
    Public ReadOnly Property Groups As RadItemCollection(Of TileGroup)
        Get
            If _groups Is Nothing Then _groups = New RadItemCollection(Of TileGroup)(Me)
            Return _groups
        End Get
    End Property

    Protected Overrides Sub OnPreRender(e As EventArgs)
        MyBase.OnPreRender(e)
        RadScript.Register(Page)
    End Sub

    Protected Overrides Sub Render(w As HtmlTextWriter)
        w.Write("<div id=""{0}"" class=""rtl"">", ClientID)
        RenderChildren(w)
        w.Write("</div>")
    End Sub
End Class

''' <summary>Renders its content, code blocks included.</summary>
Public Class RadCodeBlock
    Inherits Control
End Class

''' <summary>No script manager is needed: renders nothing.</summary>
<ParseChildren(False)>
Public Class RadScriptManager
    Inherits WebControl

    Protected Overrides Sub Render(w As HtmlTextWriter)
    End Sub
End Class

''' <summary>No AJAX: every request is a full postback; renders nothing.</summary>
<ParseChildren(False)>
Public Class RadAjaxManager
    Inherits WebControl

    Protected Overrides Sub Render(w As HtmlTextWriter)
    End Sub
End Class

''' <summary>No AJAX requests to wait for: renders nothing.</summary>
<ParseChildren(False)>
Public Class RadAjaxLoadingPanel
    Inherits WebControl

    Protected Overrides Sub Render(w As HtmlTextWriter)
    End Sub
End Class
