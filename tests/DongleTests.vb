Imports TB_Interface
Imports TB_Interface.clsInterfaces
Imports Xunit

Public Class DongleTests

    <Fact>
    Public Sub LicenceCheckRefusesAndKeysKeepTheirOwnLevel()
        'The licence key stand-in never answers with a key.
        Assert.Equal(DongleEnum.FalseOrNoAnswer, Functions.modFunctions.DongleRequest("Any.Part"))
        Dim Store As New clsDongle
        Assert.Equal(DongleEnum.None, Store.GetDongle("Tests.NeverSet"))
        Store.SetDongle("Tests.Set", DongleEnum.HightLightRed)
        'Every instance reads the same levels, keyed by the part's name.
        Assert.Equal(DongleEnum.HightLightRed, New clsDongle().GetDongle("Tests.Set"))
        Assert.Equal(DongleEnum.None, New clsDongle().GetDongle("Tests.Other"))
        Assert.True(DongleEnum.Demo <= 1 AndAlso DongleEnum.FalseOrNoAnswer = 0)
    End Sub

End Class
