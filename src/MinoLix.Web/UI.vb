Imports System.Web.Profile

Namespace MinoLix.Web.UI

    ''' <summary>
    ''' Pages derive from System.Web.UI.Page through this class, which adds no members.
    ''' </summary>
    Public Class BasePage
        Inherits System.Web.UI.Page
    End Class

    ''' <summary>The signed-in user's profile: the cart and promotion of the claim under way.</summary>
    Public Class ProfileCommon
        Inherits ProfileBase

        ''' <summary>
        ''' Both properties go through ProfileBase by the names "CartID" and "PromotionID", so those
        ''' names must match the properties configured for the profile.
        ''' </summary>
        Public Property CartID() As Integer
            Get
                Return GetPropertyValue("CartID")
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue("CartID", value)
            End Set
        End Property

        Public Property PromotionID() As Integer
            Get
                Return GetPropertyValue("PromotionID")
            End Get
            Set(ByVal value As Integer)
                SetPropertyValue("PromotionID", value)
            End Set
        End Property

    End Class

End Namespace
