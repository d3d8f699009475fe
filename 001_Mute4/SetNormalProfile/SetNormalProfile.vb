''' <summary>
''' Queued by Mute4 to run at the restore time: puts the normal profile back.
''' </summary>
Module SetNormalProfile

    Sub Main()
        SetProfile.SetProfileNormal()
    End Sub

End Module
