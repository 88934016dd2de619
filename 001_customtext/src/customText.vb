' A TextBox web control that adds the CSS ime-mode and text-align styles, chosen through two enum
' properties. During OnInit each enum value indexes a string list built in the constructor, so
' enum member order must match list order.
Imports System
Imports System.ComponentModel
Imports System.Web.UI


<DefaultProperty("Text"), _
ToolboxData("<{0}:customText runat=server></{0}:customText>")> _
Public Class customText
	Inherits System.Web.UI.WebControls.TextBox
	''' <summary>
	''' Order must match _imeModeList, because OnInit uses the numeric value as a list index; for
	''' example, disabled (2) yields "disabled".
	''' </summary>
	Enum CustomImeModeList
		active
		inactive
		disabled
		auto
	End Enum

	'/* プロパティに関する列挙型 */
	Enum CustomAlignList
		left
		right
		center
		justify
	End Enum

	Public Sub New()
		' Both lists are parallel to their enums: index n holds the CSS keyword for member n.
		Me._imeModeList = New ArrayList(New String() {"active", "inactive", "disabled", "auto"})
		Me._alignList = New ArrayList(New String() {"left", "right", "center", "justify"})
	End Sub

	'/* ime-modeのプロパティ */
	<Category("カスタム"), DefaultValue(GetType(CustomImeModeList), "disabled"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property ImeMode() As CustomImeModeList
		Get
			Return Me._imeMode
		End Get
		Set(ByVal Value As CustomImeModeList)
			Me._imeMode = Value
		End Set
	End Property

	'/* text-alignのプロパティ */
	<Category("カスタム"), DefaultValue(GetType(CustomAlignList), "left"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
	Public Property Aligen() As CustomAlignList
		Get
			Return Me._align
		End Get
		Set(ByVal Value As CustomAlignList)
			Me._align = Value
		End Set
	End Property

	' Methods
	Protected Overrides Sub OnInit(ByVal e As EventArgs)
		MyBase.OnInit(e)
		' The styles are written once, at init, so property changes made after this point are not
		' applied by this method.
		MyBase.Style("ime-mode") = Me._imeModeList(Me._imeMode)
		MyBase.Style("text-align") = Me._alignList(Me._align)
	End Sub


	' Fields
	Private _imeModeList As ArrayList
	''' <summary>
	''' Starts equal to the DefaultValue declared on ImeMode, so the designer treats it as
	''' unchanged.
	''' </summary>
	Private _imeMode As CustomImeModeList = CustomImeModeList.disabled
	Private _alignList As ArrayList
	Private _align As CustomAlignList = CustomAlignList.left
End Class
