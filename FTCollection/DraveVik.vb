''' <summary>
''' DraveVik is the name under which the C# parts reach FTCollection (`using DraveVik;`). The class
''' here is CGeneric_Collection itself under that name.
''' </summary>
Namespace Global.DraveVik

   Public Class CGeneric_Collection
      Inherits FTCollection.CGeneric_Collection

      Public Sub New()
         MyBase.New()
      End Sub

   End Class

End Namespace
