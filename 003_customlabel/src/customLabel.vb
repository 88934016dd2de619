' Extends the label with a designer-chosen alignment that is written into the rendered text-align
' style when the control initializes.
Imports System.ComponentModel
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

<ToolboxData("<{0}:customLabel runat=server></{0}:customLabel>"), _
DefaultProperty("Label")> _
Public Class customLabel
	Inherits Label

	Public Enum CustomAlignList
		left
		right
		center
		justify
	End Enum

	''' <summary>
	''' Order must match CustomAlignList, because the enum's integer value indexes this list; center
	''' (2) yields "center".
	''' </summary>
	Private _alignList As ArrayList = New ArrayList(New String() {"left", "right", "center", "justify"})
	Private _align As CustomAlignList = CustomAlignList.left

	<Category("カスタム"), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue(GetType(CustomAlignList), "left")> _
	Public Property Aligen() As CustomAlignList
		Get
			Return _align
		End Get
		Set(ByVal Value As CustomAlignList)
			_align = Value
		End Set
	End Property

	Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
		MyBase.OnInit(e)
		' _align is read only here, so the style reflects its value at init.
		MyBase.Style("text-align") = _alignList(_align)
	End Sub
End Class
