' Application class that keeps the inherited EvneNo.Console.Global behavior and exposes the
' current context's profile as a typed DefaultProfile.
Imports EvneNo.Console.Dialogs
Imports EvneNo.Console


Namespace Global.ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class global_asax
    Inherits EvneNo.Console.Global

    ''' <summary>
    ''' Shared by every instance, so only the first construction sets it; it then stays True.
    ''' </summary>
    Private Shared __initialized As Boolean

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        If Not global_asax.__initialized Then
            global_asax.__initialized = True
        End If
    End Sub

#Region "Web_Form_Designer_Generated_Code"


    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            ' CType throws InvalidCastException when the profile isn't a DefaultProfile; a Nothing
            ' profile passes through as Nothing.
            Return CType(MyBase.Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

#End Region

End Class
End Namespace
