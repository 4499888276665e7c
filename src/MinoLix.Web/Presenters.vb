Imports System.Configuration
Imports System.Data
Imports System.Data.Common
Imports MinoLix.Web.BusinessObjects
Imports MinoLix.Web.Views

Namespace MinoLix.Web.Presenters

    ''' <summary>
    ''' Fills an IMembershipView from the Users row whose login name and status both match; results
    ''' go into the view's write-only properties, not a return value.
    ''' </summary>
    Public Class MembershipPresenter

        Private ReadOnly _view As IMembershipView

        Public Sub New(ByVal view As IMembershipView)
            _view = view
        End Sub

        Public Sub GetExistingUserInformation(ByVal login As UserLogin)
            ' Only the first matching row is used; the enum is sent by name, so Status.Committed
            ' is compared as "Committed".
            Dim users As DataRowCollection = Database.Query("SELECT UserUID, UserID FROM Users WHERE LoginName = @p0 AND LoginStatus = @p1", login.LoginName, login.LoginStatus.ToString()).Rows

            _view.IsExistingUser = users.Count > 0
            If users.Count > 0 Then
                _view.LoginUserInformation = New UserInformation With {.UserID = users(0)("UserID").ToString()}
                _view.LoginUserUID = Convert.ToInt32(users(0)("UserUID"))
            Else
                ' LoginUserUID is left unset when no user matches, so a view must check
                ' IsExistingUser before using it.
                _view.LoginUserInformation = Nothing
            End If
        End Sub

    End Class

    Public Class Step3Presenter

        Private ReadOnly _view As IStep3View

        Public Sub New(ByVal view As IStep3View)
            _view = view
        End Sub

        Public Sub GetTermsAndConditions(ByVal promotionID As Integer)
            Dim promotions As DataRowCollection = Database.Query("SELECT TermsAndConditions FROM Promotions WHERE PromotionID = @p0", promotionID).Rows

            If promotions.Count > 0 Then
                _view.GetTermsAndConditions = New WebsiteInformation With {.TermsAndConditions = promotions(0)("TermsAndConditions").ToString()}
            Else
                _view.GetTermsAndConditions = Nothing
            End If
        End Sub

        Public Sub LoadSavedData(ByVal cartID As Integer)
            Dim saved As New Step3Values()
            ' IFNULL turns a cart with no saved choice into SubmitMethodID 0, so Convert.ToInt32
            ' never meets DBNull.
            Dim carts As DataRowCollection = Database.Query("SELECT CartID, IFNULL(SubmitMethodID, 0) AS SubmitMethodID FROM Carts WHERE CartID = @p0", cartID).Rows

            If carts.Count > 0 Then
                saved.CartID = Convert.ToInt32(carts(0)("CartID"))
                saved.SubmitMethodID = Convert.ToInt32(carts(0)("SubmitMethodID"))
            End If
            ' A missing cart still yields a Step3Values, with CartID 0 and SubmitMethodID 0, never
            ' Nothing.
            _view.SavedData = saved
        End Sub

        Public Sub SaveData(ByVal values As Step3Values)
            ' Values bind by position: CartID is @p0 for the WHERE clause and the rest fill @p1 to
            ' @p6 in order; any Nothing is written as NULL.
            Dim saved As Integer = Database.Execute("UPDATE Carts SET UserID = @p1, UploadDocument1 = @p2, UploadDocument2 = @p3, UploadDocument3 = @p4, SubmitMethodID = @p5, CreateUser = @p6 WHERE CartID = @p0",
                                                    values.CartID, values.UserID, values.UploadDocument1, values.UploadDocument2, values.UploadDocument3, values.SubmitMethodID, values.CreateUser)

            ' The affected-row count is the only check: if cart 7 has been deleted, nothing is
            ' updated and the view gets -1.
            _view.SaveCartID = If(saved > 0, values.CartID, -1)
        End Sub

    End Class

    ''' <summary>Runs parameterized SQL (@p0, @p1, ...) on the database of the connection string "Rebate".</summary>
    Friend Module Database

        ''' <summary>
        ''' Each command opens its own connection from the "Rebate" connection string, through the
        ''' provider factory named there; the caller must dispose both.
        ''' </summary>
        Private Function CreateCommand(ByVal sql As String, ByVal values() As Object) As DbCommand
            Dim settings As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("Rebate")
            Dim connection As DbConnection = DbProviderFactories.GetFactory(settings.ProviderName).CreateConnection()
            connection.ConnectionString = settings.ConnectionString
            connection.Open()

            Dim command As DbCommand = connection.CreateCommand()
            command.CommandText = sql
            For i As Integer = 0 To values.Length - 1
                Dim parameter As DbParameter = command.CreateParameter()
                ' Names follow argument order, so the third value passed is @p2 and the SQL must
                ' use the same numbering.
                parameter.ParameterName = "@p" & i
                parameter.Value = If(values(i), DBNull.Value)
                command.Parameters.Add(parameter)
            Next
            Return command
        End Function

        Public Function Query(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            ' Disposing the connection closes it even if the reader throws; DataTable.Load reads
            ' every row before that happens.
            Using command As DbCommand = CreateCommand(sql, values), connection As DbConnection = command.Connection
                Dim table As New DataTable()
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Function

        Public Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Using command As DbCommand = CreateCommand(sql, values), connection As DbConnection = command.Connection
                Return command.ExecuteNonQuery()
            End Using
        End Function

    End Module

End Namespace
