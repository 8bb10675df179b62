' SKELETON of the stand-in for DataDynamics.ActiveReports: declarations only. Behaviour: issue "report".
Namespace DataDynamics.ActiveReports
    Public Enum SummaryRunning
        None = 0
        Group = 1
        All = 2
    End Enum

    Public Class ActiveReport
        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)
        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Sections As New Dictionary(Of String, Section)

        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public Sub LoadLayout(ByVal objType As Type, ByVal strResource As String)
        End Sub
    End Class

    Public Class Field
        Public Value As Object
    End Class

    Public Class FieldCollection
        Private mdic As New Dictionary(Of String, Field)
        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field
        End Sub
        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property
    End Class

    Public Class Section
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Public ReadOnly Controls As New List(Of ARControl)
        Public BackColor As Color = Color.White
        Public Sub AddBookmark(ByVal strText As String)
        End Sub
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class

    Public Class ARControl
        Public Name As String = ""
        Public Text As String = ""
        Public Visible As Boolean = True
        Public Left As Single
    End Class
    Public Class TextBox
        Inherits ARControl
        Public SummaryRunning As SummaryRunning
    End Class
    Public Class Label
        Inherits ARControl
    End Class
    Public Class Line
        Inherits ARControl
    End Class
End Namespace
