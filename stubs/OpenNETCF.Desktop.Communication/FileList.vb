' Part of the stand-in for OpenNETCF.Desktop.Communication (see RAPI.vb): the files that
' RAPI.EnumFiles finds on the terminal.
Public Class FileList
    Inherits System.Collections.Generic.List(Of FileInformation)
End Class

Public Class FileInformation

    Private ReadOnly msFileName As String

    Friend Sub New(ByVal i_sFileName As String)
        msFileName = i_sFileName
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return msFileName
        End Get
    End Property

End Class
