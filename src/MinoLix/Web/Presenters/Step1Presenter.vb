Namespace MinoLix.Web.Presenters
    Public Class Step1Presenter
        Private ReadOnly view As Views.IStep1View
        Private ReadOnly service As New Services.SurveyService

        Public Sub New(ByVal view As Views.IStep1View)
            Me.view = view
        End Sub

        ' The funnel identifier is answered through the membership view's LoginUserUID.
        Public Sub GetUniqueIdentifierID(ByVal userID As String)
            view.LoginUserUID = service.GetUniqueIdentifierID(userID)
        End Sub

        ' The first promotion found supplies the survey configurables.
        Public Sub GetPromotions(ByVal brandID As Integer, ByVal channelID As Integer)
            Dim promotions As List(Of BusinessObjects.Promotion) = service.GetPromotions(brandID, channelID)
            view.Promotions = promotions
            If promotions.Count > 0 Then
                GetSurveyConfigurables(promotions(0).PromotionID)
            End If
        End Sub

        Public Sub GetSurveyConfigurables(ByVal promotionID As Integer)
            view.SurveyConfigurables = service.GetSurveyConfigurables(promotionID)
        End Sub

        ' A promotionID of -1 takes the vehicles of every promotion.
        Public Sub GetVehicleMakes(ByVal promotionID As Integer, ByVal yearID As Integer)
            view.VehicleMakes = service.GetVehicleMakes(promotionID, yearID)
        End Sub

        Public Sub GetVehicleModels(ByVal promotionID As Integer, ByVal makeID As Integer, ByVal yearID As Integer)
            view.VehicleModels = service.GetVehicleModels(promotionID, makeID, yearID)
        End Sub

        Public Sub SaveData(ByVal values As BusinessObjects.Step1Values)
            view.SaveCartID = service.SaveData(values)
        End Sub

        ' A cart the service does not hold leaves the view as it is.
        Public Sub LoadSavedData(ByVal cartID As Integer)
            Dim saved As BusinessObjects.Step1Values = service.LoadSavedData(cartID)
            If saved IsNot Nothing Then
                view.SavedData = saved
            End If
        End Sub
    End Class
End Namespace
