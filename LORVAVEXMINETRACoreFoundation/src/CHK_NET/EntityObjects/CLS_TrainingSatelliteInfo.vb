' Carries a training record's program code, description, project number and version, and video
' URL, keeping its creation date as text rather than a Date.
Namespace Chk_Net.EntityObjects
    Public Class CLS_TrainingSatelliteInfo
        Public Property ProgramCode As String
        Public Property Description As String
        Public Property CreationDate As String
        Public Property TrainingProject As Integer
        Public Property TrainingProjectVersion As String
        Public Property UrlTrainingVideo As String
    End Class

End Namespace
