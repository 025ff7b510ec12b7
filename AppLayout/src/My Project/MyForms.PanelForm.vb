Namespace My
    Partial Friend Module MyProject
        Partial Friend NotInheritable Class MyForms
            ''' <summary>PanelForm is the procedure panel PanelFrm of App, as its default instance.</summary>
            Private m_PanelForm As Global.BRAVATRO.PanelFrm

            Public Property PanelForm() As Global.BRAVATRO.PanelFrm
                Get
                    Me.m_PanelForm = Create__Instance__(Me.m_PanelForm)
                    Return Me.m_PanelForm
                End Get
                Set(ByVal value As Global.BRAVATRO.PanelFrm)
                    If value Is Me.m_PanelForm Then Return
                    If value IsNot Nothing Then Throw New ArgumentException("Property can only be set to Nothing")
                    Me.Dispose__Instance__(Of Global.BRAVATRO.PanelFrm)(Me.m_PanelForm)
                End Set
            End Property
        End Class
    End Module
End Namespace
