Namespace ETwizard
''' <summary>
''' One page of a Wizard: a container for the page's controls. The wizard shows one page at a time,
''' takes its HelpText into the description line of the header and enables Back, Next and Finish
''' from the page's flags.
''' </summary>
Public Class WizardPage
    Inherits System.Windows.Forms.Panel

    Private m_BackEnabled As Boolean = True
    Private m_NextEnabled As Boolean = True
    Private m_FinishEnabled As Boolean = False
    Private m_HelpText As String = String.Empty

    ' The wizard this page was added to (set by Wizard.Pages.Add).
    Friend Owner As Wizard

    ''' <summary>Back may be pressed while this page is shown (and it is not the first page).</summary>
    Public Property BackEnabled() As Boolean
        Get
            Return m_BackEnabled
        End Get
        Set(ByVal value As Boolean)
            m_BackEnabled = value
            If Owner IsNot Nothing Then Owner.UpdateButtons()
        End Set
    End Property

    ''' <summary>Next may be pressed while this page is shown (and it is not the last page).</summary>
    Public Property NextEnabled() As Boolean
        Get
            Return m_NextEnabled
        End Get
        Set(ByVal value As Boolean)
            m_NextEnabled = value
            If Owner IsNot Nothing Then Owner.UpdateButtons()
        End Set
    End Property

    ''' <summary>Finish may be pressed while this page is shown.</summary>
    Public Property FinishEnabled() As Boolean
        Get
            Return m_FinishEnabled
        End Get
        Set(ByVal value As Boolean)
            m_FinishEnabled = value
            If Owner IsNot Nothing Then Owner.UpdateButtons()
        End Set
    End Property

    ''' <summary>The page's text, shown in the wizard's description line while the page is shown.</summary>
    Public Property HelpText() As String
        Get
            Return m_HelpText
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            m_HelpText = value
            If Owner IsNot Nothing AndAlso Owner.CurrentPage Is Me Then Owner.ShowDescription()
        End Set
    End Property

End Class
End Namespace
