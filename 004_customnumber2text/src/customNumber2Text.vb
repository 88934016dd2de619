' A numeric-entry ASP.NET text box that extends TextBox with an IME mode and a text alignment,
' applied as inline CSS, and three client-side script handlers written out as HTML attributes. At
' OnInit, each enum property value is used as an index into a string list built in the
' constructor, giving the CSS keyword. The enum order and the list order must therefore stay the
' same.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls

<DefaultProperty("Text"), ToolboxData("<{0}:customNumber2Text runat=server></{0}:customNumber2Text>")> _
Public Class customNumber2Text
    Inherits TextBox

    Public Enum CustomImeModeList
        active = 0
        inactive = 1
        disabled = 2
        auto = 3
    End Enum '全角モード
    Public Enum CustomAlignList
        left = 0
        right = 1
        center = 2
        justify = 3
    End Enum '右詰め

    Private _imeModeList As ArrayList
    Private _imeMode As CustomImeModeList = CustomImeModeList.disabled
    Private _alignList As ArrayList
    Private _align As CustomAlignList = CustomAlignList.right
    Private _onFocus As String = "javascript:this.select();this.style.backgroundColor='#FFFFCC'"
    ''' <summary>
    ''' A non-numeric value shows an alert and takes focus back. Otherwise, subtracting 0 normalizes
    ''' the text (for example "007" becomes "7"), and an empty field ends as "0".
    ''' </summary>
    Private _onBlur As String = "javascript:if(isNaN(this.value)==true){ alert('数値を入力してください。');this.focus();return};this.value=this.value-0;if(this.value=='') this.value='0';this.style.backgroundColor='#FFFFFF'"
    ''' <summary>
    ''' Keys allowed: codes 48–57 (digits 0–9), 45 (hyphen) and 46 (period). Any other key is
    ''' cancelled by setting returnValue to false.
    ''' </summary>
    Private _onkeyPress As String = "javascript:if(((event.keyCode<48)||(event.keyCode>57))&&(event.keyCode!=45)&&(event.keyCode!=46)){window.event.returnValue=false;}"

    Public Sub New()
        ' The list order matches the enum, so an enum value picks its keyword by position. For
        ' example, disabled = 2 gives "disabled".
        _imeModeList = New ArrayList(New String() {"active", "inactive", "disabled", "auto"})
        _alignList = New ArrayList(New String() {"left", "right", "center", "justify"})
    End Sub

    <Category("カスタム"), DefaultValue(GetType(customNumber2Text.CustomImeModeList), "disabled"), System.ComponentModel.DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property ImeMode() As CustomImeModeList
        Get
            Return _imeMode
        End Get
        Set(ByVal value As CustomImeModeList)
            _imeMode = value
        End Set
    End Property

    <Category("カスタム"), DefaultValue(GetType(customNumber2Text.CustomAlignList), "right"), System.ComponentModel.DesignerSerializationVisibilityAttribute(DesignerSerializationVisibility.Visible)> _
    Public Property Aligen() As CustomAlignList
        Get
            Return _align
        End Get
        Set(ByVal value As CustomAlignList)
            _align = value
        End Set
    End Property

    Public Property onFocus() As String
        Get
            Return _onFocus
        End Get
        Set(ByVal value As String)
            _onFocus = value
        End Set
    End Property

    Public Property onBlur() As String
        Get
            Return _onBlur
        End Get
        Set(ByVal value As String)
            _onBlur = value
        End Set
    End Property

    Public Property onkeyPress() As String
        Get
            Return _onkeyPress
        End Get
        Set(ByVal value As String)
            _onkeyPress = value
        End Set
    End Property

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
        ' This runs only once, at Init, so a change to ImeMode or Aligen after this point does not
        ' reach the style.
        MyBase.Style.Item("ime-mode") = _imeModeList(_imeMode)
        MyBase.Style.Item("text-align") = _alignList(_align)
    End Sub
    Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
        'クライアントサイドのスクリプト
        writer.AddAttribute("onFocus", _onFocus)
        writer.AddAttribute("onBlur", _onBlur)
        writer.AddAttribute("onkeyPress", _onkeyPress)
        ' The script attributes are queued before the base attributes, in the same tag.
        MyBase.AddAttributesToRender(writer)
    End Sub

End Class
