Namespace MinoLix.Web.BusinessObjects

    ''' <summary>A user of the site, as the store knows it.</summary>
    Public Class UserInformation
        Public Property UserID As String
    End Class

    ''' <summary>A login name and the outcome of signing in with it.</summary>
    Public Class UserLogin
        Public Enum Status
            Success
        End Enum

        Public Property LoginName As String
        Public Property LoginStatus As Status
    End Class

    ''' <summary>The IDs that select one submission of a user's cart.</summary>
    Public Class Step3Values
        Public Property CartID As Integer
        Public Property UserID As String
        Public Property SubmissionID As Integer
        Public Property CreateUser As String
    End Class

    ''' <summary>One rebate submission, as the receipt shows it.</summary>
    Public Class SubmissionInformation
        Public Property SubmissionID As Integer
        Public Property DocumentSubmitMethodType As String
        Public Property Email As String
        Public Property FirstName As String
        Public Property LastName As String
        Public Property Address As String
        Public Property City As String
        Public Property StProv As String
        Public Property PostalCode As String
        Public Property Phone As String
        Public Property VehicleYear As Integer
        Public Property VehicleMake As String
        Public Property VehicleModel As String
        Public Property TireModel As String
        Public Property TireSize As String
        Public Property ObsaliaPromotionNumber As String
        Public Property SoccerLeagueName As String
        Public Property SoccerRebateCode As String
    End Class

End Namespace
