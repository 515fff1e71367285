'STAND-IN for the hardware licence key (dongle) that DongleRequest asks. No such key can be had here:
'this stand-in always answers that no key is present, so every part stays at its demo level.
Namespace Functions
    Public Module modFunctions
        Public Function DongleRequest(ByVal Key As String) As clsInterfaces.DongleEnum
            Return clsInterfaces.DongleEnum.FalseOrNoAnswer
        End Function
    End Module
End Namespace
