''' <summary>
''' Turns the IPictureDisp that SolidWorks hands out for a document preview into a .NET Image, through
''' the picture converter that AxHost keeps for its subclasses.
''' </summary>
Public Class Image_PictureDispConverter
    Inherits System.Windows.Forms.AxHost

    Public Sub New()
        MyBase.New("a91477fc-95bf-47ce-9d2a-5825b418953b")
    End Sub

    Public Function GetImageFromIPictureDisp(ByVal PictureDisp As Object) As System.Drawing.Image
        Return GetPictureFromIPictureDisp(PictureDisp)
    End Function
End Class
