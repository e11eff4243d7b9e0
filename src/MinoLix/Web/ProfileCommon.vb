' The site's profile: web.config names this class as the one the profile inherits, and ASP.NET
' derives the global ProfileCommon from it. Earlier survey steps set the values; anonymous
' visitors have them too.
Namespace MinoLix.Web
    Public Class ProfileCommon
        Inherits System.Web.Profile.ProfileBase

        <SettingsAllowAnonymous(True), DefaultSettingValue("0")>
        Public Property CartID As Integer
            Get
                Return CInt(GetPropertyValue("CartID"))
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue("CartID", value)
            End Set
        End Property

        <SettingsAllowAnonymous(True), DefaultSettingValue("0")>
        Public Property PromotionID As Integer
            Get
                Return CInt(GetPropertyValue("PromotionID"))
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue("PromotionID", value)
            End Set
        End Property
    End Class
End Namespace
