Namespace ETwizard
''' <summary>
''' The wizard frame of the project's dialogs: a header with the title (HelpTitle) and the shown
''' page's text (labDescription), one WizardPage at a time below it, and the buttons Help, Back,
''' Next, Finish and Cancel along the bottom. Next moves on a page and raises OnMoveNext with the page
''' now shown; Back moves back a page; Finish, Cancel and Help only raise their events (the form's
''' handlers do the work, and close the form themselves on Cancel).
''' </summary>
Public Class Wizard
    Inherits System.Windows.Forms.UserControl

    ''' <summary>Raised after Next has shown the next page; NewPage is that page (CurrentPage).</summary>
    Public Event OnMoveNext(ByVal NewPage As WizardPage)
    Public Event FinishClick()
    Public Event CancelClick()
    Public Event HelpClick()

    Private Const HeaderHeight As Integer = 50
    Private Const ButtonBarHeight As Integer = 40
    Private Const ButtonWidth As Integer = 75
    Private Const ButtonHeight As Integer = 23
    Private Const Gap As Integer = 6

    Private ReadOnly m_Pages As WizardPageCollection
    Private m_Index As Integer = -1
    Private m_StartItemIndex As Integer = 0

    Private ReadOnly pnlHeader As System.Windows.Forms.Panel
    Private ReadOnly labTitle As System.Windows.Forms.Label
    Private ReadOnly linHeader As System.Windows.Forms.Label
    Private ReadOnly linButtons As System.Windows.Forms.Label

    ''' <summary>The description line of the header: the shown page's HelpText, or a form's message.</summary>
    Public labDescription As System.Windows.Forms.Label

    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents cmdNext As System.Windows.Forms.Button
    Friend WithEvents cmdFinish As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        m_Pages = New WizardPageCollection(Me)

        pnlHeader = New System.Windows.Forms.Panel
        pnlHeader.BackColor = System.Drawing.SystemColors.Window
        labTitle = New System.Windows.Forms.Label
        labTitle.AutoSize = False
        labTitle.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Bold)
        labTitle.BackColor = System.Drawing.SystemColors.Window
        labDescription = New System.Windows.Forms.Label
        labDescription.AutoSize = False
        labDescription.BackColor = System.Drawing.SystemColors.Window
        labDescription.ForeColor = System.Drawing.SystemColors.ControlText
        pnlHeader.Controls.Add(labTitle)
        pnlHeader.Controls.Add(labDescription)

        linHeader = NewLine()
        linButtons = NewLine()

        cmdHelp = NewButton("Help")
        cmdBack = NewButton("< Back")
        cmdNext = NewButton("Next >")
        cmdFinish = NewButton("Finish")
        cmdCancel = NewButton("Cancel")

        Me.SuspendLayout()
        Me.Controls.Add(pnlHeader)
        Me.Controls.Add(linHeader)
        Me.Controls.Add(linButtons)
        Me.Controls.Add(cmdHelp)
        Me.Controls.Add(cmdBack)
        Me.Controls.Add(cmdNext)
        Me.Controls.Add(cmdFinish)
        Me.Controls.Add(cmdCancel)
        Me.Size = New System.Drawing.Size(460, 290)
        Me.ResumeLayout(False)
        UpdateButtons()
    End Sub

    Private Shared Function NewLine() As System.Windows.Forms.Label
        Dim lin As New System.Windows.Forms.Label
        lin.AutoSize = False
        lin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        lin.Height = 2
        Return lin
    End Function

    Private Shared Function NewButton(ByVal sText As String) As System.Windows.Forms.Button
        Dim cmd As New System.Windows.Forms.Button
        cmd.Text = sText
        cmd.Size = New System.Drawing.Size(ButtonWidth, ButtonHeight)
        cmd.UseVisualStyleBackColor = True
        Return cmd
    End Function

#Region "Properties"
    ''' <summary>The wizard's pages, in order. Adding a page puts it into the wizard.</summary>
    Public ReadOnly Property Pages() As WizardPageCollection
        Get
            Return m_Pages
        End Get
    End Property

    ''' <summary>The page shown now, Nothing while there is no page.</summary>
    Public ReadOnly Property CurrentPage() As WizardPage
        Get
            If m_Index < 0 OrElse m_Index >= m_Pages.Count Then Return Nothing
            Return m_Pages(m_Index)
        End Get
    End Property

    ''' <summary>The index of the page shown first; setting it shows that page.</summary>
    Public Property StartItemIndex() As Integer
        Get
            Return m_StartItemIndex
        End Get
        Set(ByVal value As Integer)
            m_StartItemIndex = value
            If value >= 0 AndAlso value < m_Pages.Count Then ShowPage(value)
        End Set
    End Property

    ''' <summary>The title in the header.</summary>
    Public Property HelpTitle() As String
        Get
            Return labTitle.Text
        End Get
        Set(ByVal value As String)
            labTitle.Text = value
        End Set
    End Property
#End Region

#Region "Pages"
    ''' <summary>Called by Pages when a page is added: the page joins the wizard's controls, hidden
    ''' unless it is the page to show.</summary>
    Friend Sub PageAdded(ByVal page As WizardPage)
        page.Owner = Me
        If page.Parent IsNot Me Then Me.Controls.Add(page)
        If m_Index < 0 Then
            Dim iStart As Integer = m_StartItemIndex
            If iStart < 0 OrElse iStart >= m_Pages.Count Then iStart = 0
            ShowPage(iStart)
        Else
            page.Visible = False
            UpdateButtons()
        End If
    End Sub

    ' Shows page iIndex and hides the others; the description line takes the page's HelpText.
    Private Sub ShowPage(ByVal iIndex As Integer)
        m_Index = iIndex
        Dim i As Integer
        For i = 0 To m_Pages.Count - 1
            If i <> iIndex Then m_Pages(i).Visible = False
        Next
        Dim page As WizardPage = m_Pages(iIndex)
        PlacePage(page)
        page.Visible = True
        page.BringToFront()
        ShowDescription()
        UpdateButtons()
    End Sub

    ''' <summary>Puts the shown page's HelpText into the description line, in the normal colour.</summary>
    Friend Sub ShowDescription()
        Dim page As WizardPage = CurrentPage
        If page Is Nothing Then Exit Sub
        labDescription.Text = page.HelpText
        labDescription.ForeColor = System.Drawing.SystemColors.ControlText
    End Sub

    ''' <summary>Enables Back, Next and Finish from the shown page's flags and its place.</summary>
    Friend Sub UpdateButtons()
        Dim page As WizardPage = CurrentPage
        If page Is Nothing Then
            cmdBack.Enabled = False
            cmdNext.Enabled = False
            cmdFinish.Enabled = False
            Exit Sub
        End If
        cmdBack.Enabled = page.BackEnabled AndAlso m_Index > 0
        cmdNext.Enabled = page.NextEnabled AndAlso m_Index < m_Pages.Count - 1
        cmdFinish.Enabled = page.FinishEnabled
    End Sub
#End Region

#Region "Layout"
    Private Sub PlacePage(ByVal page As WizardPage)
        Dim h As Integer = Math.Max(0, Me.ClientSize.Height - HeaderHeight - ButtonBarHeight)
        page.SetBounds(0, HeaderHeight, Me.ClientSize.Width, h)
    End Sub

    Protected Overrides Sub OnLayout(ByVal e As System.Windows.Forms.LayoutEventArgs)
        MyBase.OnLayout(e)
        Dim w As Integer = Me.ClientSize.Width
        Dim hAll As Integer = Me.ClientSize.Height

        pnlHeader.SetBounds(0, 0, w, HeaderHeight - 2)
        labTitle.SetBounds(8, 4, Math.Max(0, w - 16), 16)
        labDescription.SetBounds(16, 21, Math.Max(0, w - 24), HeaderHeight - 24)
        linHeader.SetBounds(0, HeaderHeight - 2, w, 2)
        linButtons.SetBounds(0, hAll - ButtonBarHeight, w, 2)

        ' The buttons' own sizes are used: the form's font scaling may have changed them.
        Dim y As Integer = hAll - ButtonBarHeight + (ButtonBarHeight - cmdCancel.Height) \ 2 + 1
        Dim x As Integer = w - 8 - cmdCancel.Width
        cmdCancel.Location = New System.Drawing.Point(x, y)
        x -= cmdFinish.Width + Gap
        cmdFinish.Location = New System.Drawing.Point(x, y)
        x -= cmdNext.Width + Gap
        cmdNext.Location = New System.Drawing.Point(x, y)
        x -= cmdBack.Width
        cmdBack.Location = New System.Drawing.Point(x, y)
        cmdHelp.Location = New System.Drawing.Point(8, y)

        For Each page As WizardPage In m_Pages
            PlacePage(page)
        Next
    End Sub

    Protected Overrides Sub OnCreateControl()
        MyBase.OnCreateControl()
        ' The designer sets the pages' own bounds after adding them; the wizard places them again.
        Me.PerformLayout()
    End Sub
#End Region

#Region "Buttons"
    Private Sub cmdNext_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        If m_Index < 0 OrElse m_Index >= m_Pages.Count - 1 Then Exit Sub
        ShowPage(m_Index + 1)
        RaiseEvent OnMoveNext(CurrentPage)
    End Sub

    Private Sub cmdBack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        If m_Index <= 0 Then Exit Sub
        ShowPage(m_Index - 1)
    End Sub

    Private Sub cmdFinish_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdFinish.Click
        RaiseEvent FinishClick()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        RaiseEvent CancelClick()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        RaiseEvent HelpClick()
    End Sub
#End Region

    ''' <summary>The wizard's pages; Add puts a page into the wizard.</summary>
    Public Class WizardPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of WizardPage)

        Private ReadOnly m_Owner As Wizard

        Friend Sub New(ByVal owner As Wizard)
            m_Owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WizardPage)
            MyBase.InsertItem(index, item)
            m_Owner.PageAdded(item)
        End Sub
    End Class

End Class
End Namespace
