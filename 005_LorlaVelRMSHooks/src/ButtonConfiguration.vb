' Keeps an in-memory list of the stored RMS buttons, read once at construction, and changes the
' database through the entity mapper. The removal methods walk that list and delete the matching
' records. AddButton numbers a new button from the list's last entry, saves it, then appends it.
Imports LorlaVel.VSFramework.Entities
Imports LorlaVel.VSFramework.Mapper
Public Class ButtonConfiguration




    Private buttons As List(Of RMSButton)

    Sub New()

        Dim common As New RMSButton()
        ' The list is loaded ordered by SequenceNumber, so AddButton can treat its last element as
        ' holding the highest number.
        buttons = DBEntityMapper.GetMapper(Of RMSButton).GetAll(Of RMSButton)("SequenceNumber")

    End Sub


    Public Sub RemoveGARLAVEXButtons()
        Dim common As New RMSButton()
        Dim mapper As DBEntityMapper = DBEntityMapper.GetMapper(Of RMSButton)
        For Each button As RMSButton In buttons
            Dim command As String = button.Command.ToLower()
            ' Lower-cased so matching ignores case; a web link must have an http or https scheme
            ' and mention lorlavel.com.
            If command.Contains("evtretail") Or command.Contains("evtrmshooks") Or command.Contains("lorlavel.rmshooks") Or command.Contains("lorlavel.rmscomhooks") Or ((command.Contains("http://") Or command.Contains("https://")) And command.Contains("lorlavel.com")) Then
                mapper.DeleteEntity(button, False)
            End If
        Next


    End Sub

    Public Sub RemoveAllButtons()
        Dim common As New RMSButton()
        Dim mapper As DBEntityMapper = DBEntityMapper.GetMapper(Of RMSButton)
        For Each button As RMSButton In buttons
            mapper.DeleteEntity(button, False)
        Next
    End Sub

    Sub AddButton(ByVal type As ButtonType, ByVal title As String, ByVal url As String, ByVal imagePath As String)
        Dim sequence As Integer = 0

        If buttons.Count > 0 Then
            ' For example, if the last button has sequence 7, the new one gets 8. An empty list
            ' starts numbering at 0.
            sequence = buttons(buttons.Count - 1).SequenceNumber + 1
        End If

        Dim button As RMSButton = RMSButton.CreateRMSButton(sequence, type, url, title, imagePath)
        DBEntityMapper.GetMapper(Of RMSButton).Save(button)
        ' Appending keeps the list's last entry current for the next AddButton call.
        buttons.Add(button)
    End Sub


End Class
