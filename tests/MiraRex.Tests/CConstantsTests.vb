Option Strict Off
Option Explicit On

Imports MiraRex
Imports Xunit

Public Class CConstantsTests

   <Fact>
   Public Sub GetConstReturnsTheConstantNamedByEachMember()
      Dim objConst As New CConstants

      Assert.Equal("QUESTION", objConst.GetConst(CConstants.genm.strQUESTION))
      Assert.Equal(gstrEP_FTP_LETTER, objConst.GetConst(CConstants.genm.cprConnection_Letter))

      ' Every member must have its field, or the callers' ToString fails on Nothing.
      For Each venmMember As CConstants.genm In [Enum].GetValues(GetType(CConstants.genm))
         Assert.IsType(Of String)(objConst.GetConst(venmMember))
      Next

      ' A number that names no member finds no field.
      Assert.Null(objConst.GetConst(CType(-1, CConstants.genm)))
   End Sub

End Class
