' Defines an ASP.NET page theme that links three style sheets and skins two kinds of ImageButton.
' The constructor fills a per-instance dictionary, keyed by control type plus SkinID, with
' ControlSkin objects. The PageTheme base class reads that dictionary through ControlSkins. When
' it skins a matching button, it calls the stored builder, which sets the image and CSS class.
Imports EvneNo.Console.Dialogs
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class Blue
  Inherits PageTheme

  Private __controlSkins As System.Collections.Specialized.HybridDictionary
  Private __linkedStyleSheets As String()
  Private Shared __initialized As Boolean
  ''' <summary>
  ''' The key pairs the ImageButton type with the SkinID "imgCalendar", so only ImageButtons with
  ''' that SkinID get the calendar skin.
  ''' </summary>
  Private Shared __BuildControl__control2_skinKey As Object = PageTheme.CreateSkinKey(GetType(ImageButton), "imgCalendar")
  Private Shared __BuildControl__control3_skinKey As Object = PageTheme.CreateSkinKey(GetType(ImageButton), "imgSelect")

  <DebuggerNonUserCode()> _
  Public Sub New()
    ' The initial capacity of 2 matches the two skins added below.
    __controlSkins = New System.Collections.Specialized.HybridDictionary(2)
    Me.__linkedStyleSheets = New String() {"~/App_Themes/Blue/ColumnTree.css", "~/App_Themes/Blue/Filter.css", "~/App_Themes/Blue/Styles.css"}
    ' Each ControlSkin wraps a builder delegate that runs when the theme is applied to a matching
    ' control.
    __controlSkins(__BuildControl__control2_skinKey) = New ControlSkin(GetType(ImageButton), New ControlSkinDelegate(AddressOf __BuildControl__control2))
    __controlSkins(__BuildControl__control3_skinKey) = New ControlSkin(GetType(ImageButton), New ControlSkinDelegate(AddressOf __BuildControl__control3))
    If Not Blue.__initialized Then
      Blue.__initialized = True
    End If
  End Sub

  Protected Overrides ReadOnly Property AppRelativeTemplateSourceDirectory() As String
    Get
      Return "/Console/App_Themes/Blue/"
    End Get
  End Property

  Protected Overrides ReadOnly Property ControlSkins() As IDictionary
    Get
      Return __controlSkins
    End Get
  End Property

  Protected Overrides ReadOnly Property LinkedStyleSheets() As String()
    Get
      Return __linkedStyleSheets
    End Get
  End Property

  <DebuggerNonUserCode()> _
  Private Function __BuildControl__control2(ByVal ctrl As Control) As Control
    ' The cast relies on the skin key's type, so only ImageButtons reach here.
    Dim button As ImageButton = CType(ctrl, ImageButton)
    button.ImageUrl = "~/App_Themes/Blue/Images/Filter/ico-calendar.png"
    button.CssClass = "filterImageButton"
    Return button
  End Function

  <DebuggerNonUserCode()> _
  Private Function __BuildControl__control3(ByVal ctrl As Control) As Control
    Dim button As ImageButton = CType(ctrl, ImageButton)
    button.ImageUrl = "~/App_Themes/Blue/Images/Filter/ico-select.png"
    button.CssClass = "filterImageButton"
    Return button
  End Function
End Class
End Namespace
