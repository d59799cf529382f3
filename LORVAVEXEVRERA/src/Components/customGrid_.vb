' Grid that, on an Enter key-down, stores the current bound row in RowSelected and then raises
' GridEnterPressed_ so handlers can read that row.
Namespace Components

	Public Class customGrid_

		Public Sub New()
			MyBase.New()
			Call InitializeComponent()
		End Sub

		Event GridEnterPressed_(ByVal sender As Object, ByVal e As EventArgs)
		Public RowSelected As DataRow
		Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

			Dim lcTableName As String

			Select Case msg.Msg
				Case &H100 ' WM_KEYDOWN
					Select Case keyData
						Case Keys.Enter
							' If the grid has no table style, or the current item is not a
							' DataRowView, the exception is swallowed: no event is raised and
							' RowSelected keeps its old value.
							Try
								Dim dt As DataTable = CType(DataSource, DataTable)
								lcTableName = TableStyles(0).GridColumnStyles(0).MappingName
								RowSelected = CType(BindingContext(DataSource, DataMember).Current, DataRowView).Row

								RaiseEvent GridEnterPressed_(Me, New EventArgs)
							Catch ex As Exception
							End Try
					End Select
			End Select
			' Enter is still passed on to default handling.
			Return MyBase.ProcessCmdKey(msg, keyData)
		End Function

		Public ReadOnly Property VerticalScrollBarVisible() As Boolean
			Get
				Return VertScrollBar.Visible
			End Get
		End Property

	End Class

End Namespace
