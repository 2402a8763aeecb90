Public Class FormGlobalization

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

    Public Sub New(ByVal fe As Object)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub


    Private Sub FormGlobalization_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An unknown code leaves the designer default, English, checked.
        If LangageApplication = "en-US" Then Me.R_en_US.Checked = True
        If LangageApplication = "de-DE" Then Me.R_de_DE.Checked = True
        If LangageApplication = "fr-FR" Then Me.R_fr_FR.Checked = True
        If LangageApplication = "it-IT" Then Me.R_it_IT.Checked = True
        If LangageApplication = "pt-BR" Then Me.R_pr_PR.Checked = True
        If LangageApplication = "zh-CHS" Then Me.R_zh_CHS.Checked = True
    End Sub

    Private Sub BtnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        ' Used if no button is checked. Only one button can be checked, so at most one test below
        ' matches.
        Dim langage As String = "en-US"
        If Me.R_en_US.Checked = True Then langage = "en-US"
        If Me.R_de_DE.Checked = True Then langage = "de-DE"
        If Me.R_fr_FR.Checked = True Then langage = "fr-FR"
        If Me.R_it_IT.Checked = True Then langage = "it-IT"
        ' R_pr_PR stores the code pt-BR.
        If Me.R_pr_PR.Checked = True Then langage = "pt-BR"
        If Me.R_zh_CHS.Checked = True Then langage = "zh-CHS"

        ' The choice is saved before restarting, so it outlives this process.
        Call SauverTexte(UserFolder & "\loca.txt", langage)

        Try
            Application.Restart()
            ' Under Mono the old process would stay alive without a window and keep the single
            ' instance, so the new one would hand over to it and quit.
            End
        Catch ex As Exception
            MsgBox("Restart program")
        End Try

    End Sub
End Class
