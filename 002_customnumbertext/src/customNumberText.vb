' A TextBox subclass for numeric entry. When the control initialises, it turns two enum properties
' into the ime-mode and text-align styles. When it renders, it adds client-side focus, blur and
' keypress scripts to the input tag. Each enum value is used as a position in a parallel string
' list, so the enum order must match the list order.
Option Explicit On 
Option Strict On

Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel

<DefaultProperty("Text"), _
ToolboxData("<{0}:customNumberText runat=server></{0}:customNumberText>")> _
Public Class customNumberText
	Inherits TextBox

	'ime-modeのデータを文字列リストに割り当て
	Private _imeModeList As New ArrayList(New String() {"active", "inactive", "disabled", "auto"})
	''' <summary>
	''' The integer value of this enum indexes _imeModeList, so disabled (2) gives "disabled".
	''' </summary>
	Public Enum CustomImeModeList
		active
		inactive
		disabled
		auto
	End Enum

	<DefaultValue(GetType(CustomImeModeList), "disabled"), _
	Category("カスタム"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property ImeMode() As CustomImeModeList
		Get
			Return _imeMode
		End Get
		Set(ByVal Value As CustomImeModeList)
			_imeMode = Value
		End Set
	End Property
	Private _imeMode As CustomImeModeList = CustomImeModeList.disabled

	Private _alignList As New ArrayList(New String() {"left", "right", "center", "justify"})
	''' <summary>
	''' The integer value of this enum indexes _alignList, so right (1) gives "right".
	''' </summary>
	Public Enum CustomAlignList
		left
		right
		center
		justify
	End Enum

	<DefaultValue(GetType(CustomAlignList), "right"), _
	Category("カスタム"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property Aligen() As CustomAlignList
		Get
			Return _align
		End Get
		Set(ByVal Value As CustomAlignList)
			_align = Value
		End Set
	End Property
	Private _align As CustomAlignList = CustomAlignList.right

	Public Property onFocus() As String
		Get
			Return _onFocus
		End Get
		Set(ByVal Value As String)
			_onFocus = Value
		End Set
	End Property
	''' <summary>
	''' Strips commas so the raw number can be edited; "1,234" becomes "1234".
	''' </summary>
	Private _onFocus As String = _
		"javascript:this.value=this.value.replace(/,/g,'');this.select();this.style.backgroundColor='#FFFFCC'"

	''' <summary>
	''' The blur script rejects non-numbers and coerces the value by subtracting 0. Its loop then
	''' inserts one comma group per pass, so "1234567" becomes "1234,567" and then "1,234,567". An
	''' empty value becomes "0".
	''' </summary>
	Public Property onBlur() As String
		Get
			Return _onBlur
		End Get
		Set(ByVal Value As String)
			_onBlur = Value
		End Set
	End Property
	'３桁カンマがつかないバグ解消
	Private _onBlur As String = _
		"javascript:" & _
		"if(isNaN(this.value)==true){ alert('数値を入力してください。');this.focus();return};" & _
		"this.value=this.value-0;" & _
		"while(this.value!=(tmpStr=this.value.replace(/^([+-]?\d+)(\d\d\d)/,'$1,$2'))){this.value=tmpStr;};" & _
		"if(this.value=='') this.value='0';" & _
		"this.style.backgroundColor='#FFFFFF'"

	Public Property onkeyPress() As String
		Get
			Return _onkeyPress
		End Get
		Set(ByVal Value As String)
			_onkeyPress = Value
		End Set
	End Property
	''' <summary>
	''' Allows only key codes 48 to 57 (digits), 45 and 46.
	''' </summary>
	Private _onkeyPress As String = _
		"javascript:" & _
		"if(((event.keyCode<48)||(event.keyCode>57))&&(event.keyCode!=45)&&(event.keyCode!=46)){window.event.returnValue=false;}"

	''' <summary>
	''' customNumberText オブジェクトの初期化
	''' </summary>
	''' <remarks>
	''' style["ime-mode"]にCustomImeModeList型でImeModeを設定する。
	''' </remarks>
	Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
		MyBase.OnInit(e)
		' Styles are set only here, so changing ImeMode or Aligen after OnInit does not update
		' them.
		Style("ime-mode") = CType(_imeModeList(_imeMode), String)
		Style("text-align") = CType(_alignList(_align), String)
	End Sub

	''' <summary>
	''' コントロールに属性を追加．
	''' </summary>
	''' <remarks>
	''' コンパイル後、最終的なhtml出力で&lt;input&gt;に属性を追加
	''' </remarks>
	Protected Overrides Sub AddAttributesToRender(ByVal writer As HtmlTextWriter)
		' Setting any of the script properties replaces its whole default script.
		writer.AddAttribute("onFocus", _onFocus)
		writer.AddAttribute("onBlur", _onBlur)
		writer.AddAttribute("onkeyPress", _onkeyPress)
		MyBase.AddAttributesToRender(writer)
	End Sub

End Class
