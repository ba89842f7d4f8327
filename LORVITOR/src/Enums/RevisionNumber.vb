' Revision kinds of a version, from stable to preview, each tagged with a short Description label.
Namespace Enums
    ''' <summary>Identifica tipologia revisione.</summary>
    Public Enum RevisionNumber
        <ComponentModel.Description("")> Stable = 0
        <ComponentModel.Description("beta")> Beta = 1
        <ComponentModel.Description("RC")> ReleaseCandidate = 2
        <ComponentModel.Description("CTP")> CommunitiTecnologicalPreview = 3
    End Enum
End Namespace
