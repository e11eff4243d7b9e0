Namespace MinoLix.Web.Views
    ' Step1Presenter answers the funnel identifier through IMembershipView.LoginUserUID.
    Public Interface IStep1View
        Inherits IMembershipView
        ''' <summary>
        ''' Assigned even when the service finds no promotion, and in that case SurveyConfigurables
        ''' is not set at all.
        ''' </summary>
        WriteOnly Property Promotions As List(Of BusinessObjects.Promotion)
        ''' <summary>
        ''' Receives whatever cart ID service.SaveData returns for the values saved.
        ''' </summary>
        WriteOnly Property SaveCartID As Integer
        WriteOnly Property SavedData As BusinessObjects.Step1Values
        WriteOnly Property SurveyConfigurables As List(Of BusinessObjects.SurveyQuestion)
        WriteOnly Property ValidateData As BusinessObjects.Step1ValidationItems
        ''' <summary>
        ''' GetVehicleMakes fills this, and GetVehicleModels fills VehicleModels, each straight from
        ''' the service for the promotion and year given.
        ''' </summary>
        WriteOnly Property VehicleMakes As List(Of BusinessObjects.GenericListItem)
        WriteOnly Property VehicleModels As List(Of BusinessObjects.GenericListItem)
        WriteOnly Property VehicleYears As List(Of BusinessObjects.GenericListItem)
    End Interface
End Namespace
