' Stand-in for the back-end service that the presenters call ("the service" of the page's
' comments), which can't be had here. It answers from stubs/service-data.xml (promotions with
' their survey questions and vehicles, and users) and keeps carts and funnel identifiers in
' App_Data/service-state.xml under the site's folder.
Namespace MinoLix.Web.Services
    Public Class SurveyService
        ' The site's folder (src/); tests that run outside ASP.NET point it there themselves.
        Public Shared SiteFolder As String = System.Web.HttpRuntime.AppDomainAppPath
        Private Shared ReadOnly Gate As New Object

        ' What the service keeps between calls.
        Public Class State
            Public Carts As New List(Of BusinessObjects.Step1Values)
            ' A user's funnel identifier is that user's place in this list, counting from 1.
            Public IdentifiedUsers As New List(Of String)
        End Class

        Public Function GetPromotions(ByVal brandID As Integer, ByVal channelID As Integer) As List(Of BusinessObjects.Promotion)
            Return (From p In Data.<promotion>
                    Where CInt(p.@brand) = brandID AndAlso CInt(p.@channel) = channelID
                    Select New BusinessObjects.Promotion With {.PromotionID = CInt(p.@id), .BrandID = brandID, .ChannelID = channelID}).ToList()
        End Function

        Public Function GetSurveyConfigurables(ByVal promotionID As Integer) As List(Of BusinessObjects.SurveyQuestion)
            Return (From q In Promotions(promotionID).<question>
                    Select New BusinessObjects.SurveyQuestion With {.Number = CInt(q.@number), .Text = q.@text,
                        .Answers = Items(q.<answer>, "value", "text")}).ToList()
        End Function

        Public Function GetVehicleMakes(ByVal promotionID As Integer, ByVal yearID As Integer) As List(Of BusinessObjects.GenericListItem)
            Return Items(Promotions(promotionID).<vehicle>.Where(Function(v) CInt(v.@year) = yearID), "make", "makeName")
        End Function

        Public Function GetVehicleModels(ByVal promotionID As Integer, ByVal makeID As Integer, ByVal yearID As Integer) As List(Of BusinessObjects.GenericListItem)
            Return Items(Promotions(promotionID).<vehicle>.Where(Function(v) CInt(v.@year) = yearID AndAlso CInt(v.@make) = makeID), "model", "modelName")
        End Function

        ' Nothing when the login name is unknown.
        Public Function GetUserInformation(ByVal loginName As String) As BusinessObjects.UserInformation
            Return (From u In Data.<user> Where u.@login = loginName
                    Select New BusinessObjects.UserInformation With {.UserID = u.@id}).FirstOrDefault()
        End Function

        ' Made on a user's first request.
        Public Function GetUniqueIdentifierID(ByVal userID As String) As Integer
            Return Change(Function(state)
                              If Not state.IdentifiedUsers.Contains(userID) Then state.IdentifiedUsers.Add(userID)
                              Return state.IdentifiedUsers.IndexOf(userID) + 1
                          End Function)
        End Function

        ' A cart with an ID the service holds is replaced; any other is stored under a new ID.
        Public Function SaveData(ByVal values As BusinessObjects.Step1Values) As Integer
            Return Change(Function(state)
                              Dim index As Integer = state.Carts.FindIndex(Function(c) c.CartID = values.CartID)
                              If index < 0 Then
                                  values.CartID = state.Carts.Select(Function(c) c.CartID).DefaultIfEmpty().Max() + 1
                                  state.Carts.Add(values)
                              Else
                                  state.Carts(index) = values
                              End If
                              Return values.CartID
                          End Function)
        End Function

        ' Nothing when the service holds no such cart.
        Public Function LoadSavedData(ByVal cartID As Integer) As BusinessObjects.Step1Values
            SyncLock Gate
                Return Stored().Carts.Find(Function(c) c.CartID = cartID)
            End SyncLock
        End Function

        Private Shared ReadOnly Property Data As XElement
            Get
                Return XElement.Load(Path.Combine(SiteFolder, "..", "stubs", "service-data.xml"))
            End Get
        End Property

        ' -1 stands for every promotion.
        Private Shared Function Promotions(ByVal promotionID As Integer) As IEnumerable(Of XElement)
            Return Data.<promotion>.Where(Function(p) promotionID = -1 OrElse CInt(p.@id) = promotionID)
        End Function

        ' One item for each distinct value, in the order of the data.
        Private Shared Function Items(ByVal elements As IEnumerable(Of XElement), ByVal value As String, ByVal text As String) As List(Of BusinessObjects.GenericListItem)
            Return elements.GroupBy(Function(e) CInt(e.Attribute(value))).Select(Function(g) _
                New BusinessObjects.GenericListItem With {.Value = g.Key, .Text = g.First().Attribute(text).Value}).ToList()
        End Function

        Private Shared ReadOnly Property StateFile As String
            Get
                Return Path.Combine(SiteFolder, "App_Data", "service-state.xml")
            End Get
        End Property

        Private Shared ReadOnly Serializer As New System.Xml.Serialization.XmlSerializer(GetType(State))

        ' The state as stored; empty before the first change.
        Public Shared Function Stored() As State
            If Not File.Exists(StateFile) Then Return New State
            Using reader As Stream = File.OpenRead(StateFile)
                Return CType(Serializer.Deserialize(reader), State)
            End Using
        End Function

        Public Shared Sub Keep(ByVal state As State)
            Directory.CreateDirectory(Path.GetDirectoryName(StateFile))
            Using writer As Stream = File.Create(StateFile)
                Serializer.Serialize(writer, state)
            End Using
        End Sub

        ' Lets work change the stored state and writes it back, one call at a time.
        Private Shared Function Change(Of T)(ByVal work As Func(Of State, T)) As T
            SyncLock Gate
                Dim state As State = Stored()
                Dim result As T = work(state)
                Keep(state)
                Return result
            End SyncLock
        End Function
    End Class
End Namespace
