''' <summary>
''' A payment line of listDetailTiers, written and read back as XML by enregistrerDia and LoadDia.
''' </summary>
Public Class CEncaissement
End Class
