''' <summary>
''' Holds two shared 3001-slot arrays; langCall has an empty body.
''' </summary>
Module modulesFacturesDocsEdit

    Public ClieTabOptions(3000) As FieldOption
    Public listDetailTiers(3000) As CEncaissement

    Public Sub langCall()

    End Sub

End Module
