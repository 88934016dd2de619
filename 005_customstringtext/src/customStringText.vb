''' <summary>
''' Renders a TextBox whose CSS ime-mode and text-align come from two enum properties, and which
''' carries onFocus and onBlur script attributes. The constructor fills two string lists, OnInit
''' turns each enum value into a style by indexing those lists, and AddAttributesToRender writes the
''' two script strings before the base attributes.
''' </summary>
<System.Web.UI.ToolboxData("<{0}:customStringText runat=server></{0}:customStringText>"), _
	System.ComponentModel.DefaultProperty("Text")> _
	Public Class customStringText
    Inherits System.Web.UI.WebControls.TextBox
    'IME
    Dim _imeModeList As System.Collections.ArrayList
    ''' <summary>
    ''' OnInit uses these members' numeric values as indexes into _imeModeList, so their order must
    ''' match that list; for example disabled is 2, which gives "disabled".
    ''' </summary>
    Public Enum CustomImeModeList
        active
        inactive
        disabled
        auto
    End Enum
    ''' <summary>
    ''' Matches the DefaultValue attribute, so the designer leaves it out of the markup unless it is
    ''' changed.
    ''' </summary>
    Private _imeMode As CustomImeModeList = CustomImeModeList.disabled

    ''' <summary>
    ''' The lists must exist before OnInit indexes them.
    ''' </summary>
    Public Sub New()

        '配列作成
        _imeModeList = New ArrayList(New String() {"active", _
                                                  "inactive", _
                                                  "disabled", _
                                                  "auto"})

        '配列作成 アライン
        _alignList = New ArrayList(New String() {"left", _
                                                  "right", _
                                                  "center", _
                                                  "justify"})

    End Sub


    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
    System.ComponentModel.Category("カスタム"), _
    System.ComponentModel.DefaultValue(GetType(CustomImeModeList), "disabled")> _
    Property ImeMode() As CustomImeModeList
        Get

            Return _imeMode

        End Get
        Set(ByVal _Value As CustomImeModeList)

            _imeMode = _Value

        End Set
    End Property

    'Align

    Public Enum CustomAlignList
        ''' <summary>
        ''' Same ordering rule against _alignList: left is 0 and gives "left", and justify is 3 and
        ''' gives "justify".
        ''' </summary>
        left
        right
        center
        justify
    End Enum
    Dim _alignList As System.Collections.ArrayList
    Private _align As CustomAlignList = CustomAlignList.left

    <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible), _
    System.ComponentModel.DefaultValue(GetType(CustomAlignList), "left"), _
    System.ComponentModel.Category("カスタム")> _
    Property Aligen() As CustomAlignList
        Get

            Return _align

        End Get
        Set(ByVal _Value As CustomAlignList)

            _align = _Value

        End Set
    End Property

    ''' <summary>
    ''' Selects the text and tints the background when the box gets focus. It is written to the page
    ''' verbatim.
    ''' </summary>
    Private _onFocus As String = "javascript:this.select();this.style.backgroundColor='#FFFFCC'"
    Public Property onFocus() As String
        Get

            Return _onFocus

        End Get
        Set(ByVal _Value As String)

            _onFocus = _Value

        End Set
    End Property

    ''' <summary>
    ''' Puts back the white background that onFocus changed.
    ''' </summary>
    Private _onBlur As String = "javascript:this.style.backgroundColor='#FFFFFF'"
    Public Property onBlur() As String
        Get

            Return _onBlur

        End Get
        Set(ByVal _Value As String)

            _onBlur = _Value

        End Set
    End Property


    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        ' The styles are set only here, so a change to ImeMode or Aligen made after init does not
        ' reach them.
        MyBase.OnInit(e)


        'Set the initial value
        Style("ime-mode") = _imeModeList(_imeMode)
        Style("text-align") = _alignList(_align)


    End Sub

    Protected Overrides Sub AddAttributesToRender(ByVal writer As System.Web.UI.HtmlTextWriter)
        ' A null or empty script string is passed through unchanged.
        writer.AddAttribute("onFocus", _onFocus)
        writer.AddAttribute("onBlur", _onBlur)
        MyBase.AddAttributesToRender(writer)

    End Sub

End Class
