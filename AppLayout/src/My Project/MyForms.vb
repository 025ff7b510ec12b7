Namespace My
    Partial Friend Module MyProject
        ''' <summary>
        ''' Other names under which the code reaches forms: PassForm is the main window PASSFrm;
        ''' the splash and registration windows are the program's shared ones in App.
        ''' </summary>
        Partial Friend NotInheritable Class MyForms

            Public ReadOnly Property PassForm() As Global.App.Layout.PASSFrm
                Get
                    Return Me.PASSFrm
                End Get
            End Property

            Private m_SplashScreenFrm As Global.BRAVATRO.SplashScreenFrm

            Public Property SplashScreenFrm() As Global.BRAVATRO.SplashScreenFrm
                Get
                    Me.m_SplashScreenFrm = Create__Instance__(Me.m_SplashScreenFrm)
                    Return Me.m_SplashScreenFrm
                End Get
                Set(ByVal value As Global.BRAVATRO.SplashScreenFrm)
                    If value Is Me.m_SplashScreenFrm Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Of Global.BRAVATRO.SplashScreenFrm)(Me.m_SplashScreenFrm)
                End Set
            End Property

            Private m_RegistrationFrm As Global.BRAVATRO.RegistrationFrm

            Public Property RegistrationFrm() As Global.BRAVATRO.RegistrationFrm
                Get
                    Me.m_RegistrationFrm = Create__Instance__(Me.m_RegistrationFrm)
                    Return Me.m_RegistrationFrm
                End Get
                Set(ByVal value As Global.BRAVATRO.RegistrationFrm)
                    If value Is Me.m_RegistrationFrm Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Of Global.BRAVATRO.RegistrationFrm)(Me.m_RegistrationFrm)
                End Set
            End Property
        End Class
    End Module
End Namespace
