Namespace MinoLix.Web.UI

    ''' <summary>The base of the site's pages.</summary>
    Public Class BasePage
        Inherits System.Web.UI.Page
    End Class

End Namespace

Namespace MinoLix.Web.Utility

    ''' <summary>Values shared across the site.</summary>
    Public Class Constant
        Public Enum SubmissionMethod
            OnLine
        End Enum
    End Class

End Namespace

Namespace AppProfile

    ''' <summary>The signed-in user's profile: the cart and submission that the receipt shows.</summary>
    Public Class ProfileCommon
        Inherits ProfileBase

        Public ReadOnly Property CartID As Integer
            Get
                Return CInt(Me.GetPropertyValue("CartID"))
            End Get
        End Property

        Public ReadOnly Property SubmissionID As Integer
            Get
                Return CInt(Me.GetPropertyValue("SubmissionID"))
            End Get
        End Property
    End Class

End Namespace
