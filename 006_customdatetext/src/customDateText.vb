' A TextBox for typing dates with client-side script: on focus the script removes slashes and
' selects the text, on blur it puts a slash before every second digit counted from the right, and
' key presses are limited to digits and '/'. The ImeMode and Aligen enum values become CSS
' ime-mode and text-align values in OnInit, and the three script strings are written as event
' attributes at render time.
Imports System.ComponentModel
Imports System.Web.UI

<DefaultProperty("Text")> _
<ToolboxData("<{0}:customDateText runat=server></{0}:customDateText>")> _
Public Class customDateText
    Inherits System.Web.UI.WebControls.TextBox

    Private _imeModeList As ArrayList
    Private _imeMode As CustomImeModeList = CustomImeModeList.disabled
    Private _alignList As ArrayList
    Private _align As CustomAlignList = CustomAlignList.left
    ''' <summary>
    ''' Keeps every character except '/', so "24/01/15" becomes "240115" for editing, then
    ''' highlights the box.
    ''' </summary>
    Private _onFocus As String = _
        "javascript:n='';len=this.value.length;" & _
        "for(i=len-1; i>=0; i--){ " & _
        "if(this.value.charAt(i)!='/') n=this.value.charAt(i)+n;" & _
        "};this.value=n;this.select();this.style.backgroundColor='#FFFFCC'"
    ''' <summary>
    ''' First strips slashes, then scans from the right and adds '/' after each pair of digits
    ''' except at the start: "240115" becomes "24/01/15".
    ''' </summary>
    Private _onBlur As String = _
        "javascript:n='';len=this.value.length;" & _
        "for(i=len-1; i>=0; i--){ " & _
        "if(this.value.charAt(i)!='/') n=this.value.charAt(i)+n;" & _
        "};this.value=n;" & _
        "n='';len=this.value.length;" & _
        "for(i=len-1; i>=0; i--){ " & _
        "n=this.value.charAt(i)+n;if((((len-i)%2)==0)&&(i!=0)) n='/'+n;" & _
        "};this.value=n;this.style.backgroundColor='#FFFFFF'"
    ''' <summary>
    ''' Blocks any key whose code is outside 48 to 57 (digits 0 to 9) and is not 47 ('/').
    ''' </summary>
    Private _onkeyPress As String = _
        "javascript:if(((event.keyCode<48)||(event.keyCode>57))&&(event.keyCode!=47))" & _
        "{window.event.returnValue=false;}"

    Enum CustomImeModeList
        active
        inactive
        disabled
        auto
    End Enum

    Enum CustomAlignList
        left
        right
        center
        justify
    End Enum

    ''' <summary>
    ''' The string order must match the enum declaration order, because OnInit looks up each list by
    ''' enum value, so disabled (2) gives "disabled".
    ''' </summary>
    Sub New()
        _imeModeList = New ArrayList( _
            New String() {"active", "inactive", "disabled", "auto"})
        _alignList = New ArrayList( _
            New String() {"left", "right", "center", "justify"})
    End Sub

    <Category("カスタム"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(GetType(CustomImeModeList), "disabled")> _
    Public Property ImeMode() As CustomImeModeList
        Get
            Return _imeMode
        End Get
        Set(ByVal Value As CustomImeModeList)
            _imeMode = Value
        End Set
    End Property

    <Category("カスタム"), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), _
    DefaultValue(GetType(CustomAlignList), "left")> _
    Public Property Aligen() As CustomAlignList
        Get
            Return _align
        End Get
        Set(ByVal Value As CustomAlignList)
            _align = Value
        End Set
    End Property

    ''' <summary>
    ''' Setting any of these script properties replaces the default behaviour entirely.
    ''' </summary>
    Public Property onFocus() As String
        Get
            Return _onFocus
        End Get
        Set(ByVal Value As String)
            _onFocus = Value
        End Set
    End Property

    Public Property onBlur() As String
        Get
            Return _onBlur
        End Get
        Set(ByVal Value As String)
            _onBlur = Value
        End Set
    End Property

    Public Property onkeyPress() As String
        Get
            Return _onkeyPress
        End Get
        Set(ByVal Value As String)
            _onkeyPress = Value
        End Set
    End Property

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
        ' Style is only assigned here, so ImeMode or Aligen changes made after initialization do
        ' not reach the style.
        MyBase.Style.Item("ime-mode") = _imeModeList(_imeMode)
        MyBase.Style.Item("text-align") = _alignList(_align)
    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        ' These script attributes are added before the base TextBox attributes.
        writer.AddAttribute("onFocus", _onFocus)
        writer.AddAttribute("onBlur", _onBlur)
        writer.AddAttribute("onkeyPress", _onkeyPress)

        MyBase.AddAttributesToRender(writer)
    End Sub

End Class
