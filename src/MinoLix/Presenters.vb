Namespace MinoLix.Web.Presenters

    ''' <summary>The site's store: the connection string named "Store" in web.config.</summary>
    Friend Class Store

        ''' <summary>
        ''' Opens a connection through the ADO.NET provider factory named by the providerName of the
        ''' "Store" entry, so no presenter depends on a provider-specific type. The connection is
        ''' returned already open, and the caller owns it: each presenter disposes it with its
        ''' command in one Using block.
        ''' </summary>
        Public Shared Function OpenConnection() As DbConnection
            Dim settings = ConfigurationManager.ConnectionStrings("Store")
            Dim connection = DbProviderFactories.GetFactory(settings.ProviderName).CreateConnection()
            connection.ConnectionString = settings.ConnectionString
            connection.Open()
            Return connection
        End Function

        Public Shared Sub AddParameter(command As DbCommand, name As String, value As Object)
            Dim parameter = command.CreateParameter()
            parameter.ParameterName = name
            parameter.Value = value
            command.Parameters.Add(parameter)
        End Sub

    End Class

    ''' <summary>Looks up the site's users for an IMembershipView.</summary>
    Public Class MembershipPresenter
        ''' <summary>
        ''' Set once by the constructor. Each lookup writes its results into this view rather than
        ''' returning them.
        ''' </summary>
        Private _view As IMembershipView

        Public Sub New(view As IMembershipView)
            Me._view = view
        End Sub

        ''' <summary>Hands the user whose login name is userLogin's to the view; Nothing when there is none.</summary>
        Public Sub GetExistingUserInformation(userLogin As UserLogin)
            ' Stays Nothing unless a row matches. The view then gets Nothing and a False
            ' IsExistingUser together.
            Dim userInfo As UserInformation = Nothing
            Using connection = Store.OpenConnection(), command = connection.CreateCommand()
                command.CommandText = "SELECT UserID FROM Users WHERE LoginName = @LoginName"
                Store.AddParameter(command, "@LoginName", userLogin.LoginName)
                ' ExecuteScalar gives the first column of the first row, or Nothing when no user
                ' has that login name. If several rows share the name, only the first one's ID is
                ' used.
                Dim userID = command.ExecuteScalar()
                If userID IsNot Nothing Then
                    userInfo = New UserInformation()
                    userInfo.UserID = CStr(userID)
                End If
            End Using
            ' The view is written after the Using block, so the connection is already closed. The
            ' login that was passed in is handed back unchanged as LoginResult.
            Me._view.IsExistingUser = userInfo IsNot Nothing
            Me._view.LoginUserInformation = userInfo
            Me._view.LoginResult = userLogin
        End Sub
    End Class

    ''' <summary>Reads submissions for an IReceiptView.</summary>
    Public Class ReceiptPresenter
        Private _view As IReceiptView

        Public Sub New(view As IReceiptView)
            Me._view = view
        End Sub

        ''' <summary>
        ''' Hands the submission whose SubmissionID, CartID and UserID are those of stepValues to
        ''' the view; nothing when none matches.
        ''' </summary>
        Public Sub GetSubmissionData(stepValues As Step3Values, method As Utility.Constant.SubmissionMethod, flag As Boolean, value1 As Integer, value2 As Integer, text As String)
            ' Matches on all three IDs at once, so a row is found only when the submission belongs
            ' to both that cart and that user. For example, SubmissionID 10 with CartID 110 but
            ' another UserID finds nothing.
            Using connection = Store.OpenConnection(), command = connection.CreateCommand()
                command.CommandText = "SELECT * FROM Submissions WHERE SubmissionID = @SubmissionID AND CartID = @CartID AND UserID = @UserID"
                Store.AddParameter(command, "@SubmissionID", stepValues.SubmissionID)
                Store.AddParameter(command, "@CartID", stepValues.CartID)
                Store.AddParameter(command, "@UserID", stepValues.UserID)
                Using reader = command.ExecuteReader()
                    ' Only the first matching row is read. With no row, SubmissionInfo is never
                    ' assigned, and the view keeps whatever it held.
                    If reader.Read() Then
                        Dim info As New SubmissionInformation()
                        ' Reads a column as a String. DBNull, or any non-string value, becomes
                        ' Nothing instead of throwing.
                        Dim field = Function(name As String) TryCast(reader(name), String)
                        ' Converted directly because the row was selected by this very ID, so the
                        ' column cannot be NULL here.
                        info.SubmissionID = CInt(reader("SubmissionID"))
                        info.DocumentSubmitMethodType = field("DocumentSubmitMethodType")
                        info.Email = field("Email")
                        info.FirstName = field("FirstName")
                        info.LastName = field("LastName")
                        info.Address = field("Address")
                        info.City = field("City")
                        info.StProv = field("StProv")
                        info.PostalCode = field("PostalCode")
                        info.Phone = field("Phone")
                        ' An Integer cannot hold Nothing, so a NULL VehicleYear is skipped and
                        ' stays 0 rather than failing in CInt.
                        If Not IsDBNull(reader("VehicleYear")) Then info.VehicleYear = CInt(reader("VehicleYear"))
                        info.VehicleMake = field("VehicleMake")
                        info.VehicleModel = field("VehicleModel")
                        info.TireModel = field("TireModel")
                        info.TireSize = field("TireSize")
                        info.ObsaliaPromotionNumber = field("ObsaliaPromotionNumber")
                        info.SoccerLeagueName = field("SoccerLeagueName")
                        info.SoccerRebateCode = field("SoccerRebateCode")
                        Me._view.SubmissionInfo = info
                    End If
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>Records ad impressions for an IReceiptViewImpression.</summary>
    Public Class ImpressionPresenter
        Private _view As IReceiptViewImpression

        Public Sub New(view As IReceiptViewImpression)
            Me._view = view
        End Sub

        ''' <summary>Stores one impression row; the view's AdImpression tells whether it was stored.</summary>
        Public Sub AddAdImpression(adID As Short, userName As String, url As String, imageName As String, views As Integer, clicks As Integer)
            ' The Try also covers opening the connection. A missing table or an unreachable store
            ' therefore ends as AdImpression = False, while exceptions other than DbException
            ' still propagate.
            Try
                Using connection = Store.OpenConnection(), command = connection.CreateCommand()
                    command.CommandText = "INSERT INTO AdImpressions (AdID, UserName, Url, ImageName, Views, Clicks, CreateDate) VALUES (@AdID, @UserName, @Url, @ImageName, @Views, @Clicks, @CreateDate)"
                    Store.AddParameter(command, "@AdID", adID)
                    Store.AddParameter(command, "@UserName", userName)
                    Store.AddParameter(command, "@Url", url)
                    Store.AddParameter(command, "@ImageName", imageName)
                    Store.AddParameter(command, "@Views", views)
                    Store.AddParameter(command, "@Clicks", clicks)
                    ' The timestamp comes from the web server's local clock at insert time; the
                    ' caller does not supply it.
                    Store.AddParameter(command, "@CreateDate", DateTime.Now)
                    command.ExecuteNonQuery()
                End Using
                ' Reached only after ExecuteNonQuery returned, so True means the row was written.
                Me._view.AdImpression = True
            Catch ex As DbException
                Me._view.AdImpression = False
            End Try
        End Sub
    End Class

End Namespace
