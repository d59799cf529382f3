' Stand-in for DevExpress.XtraSplashScreen.SplashScreenManager as CLS_CuentaContableBAL uses it: shows a wait
' form of the given type while work runs, with a description, and closes it.

Namespace DevExpress.XtraSplashScreen

    Public Class SplashScreenManager
        Private Shared mDefault As SplashScreenManager
        Private ReadOnly mForm As Form

        Private Sub New(ByVal splashForm As Form)
            mForm = splashForm
        End Sub

        ''' <summary>The manager of the wait form that is open, Nothing when none is.</summary>
        Public Shared ReadOnly Property [Default] As SplashScreenManager
            Get
                Return mDefault
            End Get
        End Property

        Public ReadOnly Property IsSplashFormVisible As Boolean
            Get
                Return mForm IsNot Nothing AndAlso Not mForm.IsDisposed AndAlso mForm.Visible
            End Get
        End Property

        ''' <summary>
        ''' Creates a form of splashFormType and shows it on top, centred on the screen; fading is not drawn. While one
        ''' is open, another call throws when throwExceptionIfAlreadyOpened, and is ignored otherwise.
        ''' </summary>
        Public Shared Sub ShowForm(ByVal parentForm As Form, ByVal splashFormType As Type, ByVal useFadeIn As Boolean,
                                   ByVal useFadeOut As Boolean, ByVal throwExceptionIfAlreadyOpened As Boolean)
            If mDefault IsNot Nothing AndAlso mDefault.IsSplashFormVisible Then
                If throwExceptionIfAlreadyOpened Then Throw New InvalidOperationException("A wait form is already open.")
                Return
            End If
            Dim splash As Form = CType(Activator.CreateInstance(splashFormType), Form)
            splash.StartPosition = FormStartPosition.CenterScreen
            splash.TopMost = True
            splash.Show()
            splash.Update()
            mDefault = New SplashScreenManager(splash)
        End Sub

        ''' <summary>The description is shown as the wait form's text.</summary>
        Public Sub SetWaitFormDescription(ByVal description As String)
            If IsSplashFormVisible Then
                mForm.Text = description
                mForm.Update()
            End If
        End Sub

        Public Shared Sub CloseForm()
            If mDefault IsNot Nothing Then
                mDefault.mForm.Close()
                mDefault.mForm.Dispose()
                mDefault = Nothing
            End If
        End Sub
    End Class

End Namespace
