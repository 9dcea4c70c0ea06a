''' <summary>
''' Inherits AxHost to reach its protected shared picture conversions, which turn System.Drawing
''' images into OLE IPictureDisp objects and back. The shared functions only wrap those calls,
''' casting the result to stdole.IPictureDisp for command-bar button pictures.
''' </summary>
Public Class ImageConverter
    Inherits System.Windows.Forms.AxHost

#Region "ConstructorStuff"

    Friend Sub New()

        ' unique identifier for AxHost
        MyBase.New("63109182-966B-4e3c-A8B2-8BC4A88D221C")
    End Sub

#End Region

#Region "Methods"

    ' returns stdole.IPictureDisp as IPictureDisp
    Public Shared Function GetIPictureDispFromPicture(ByVal image As System.Drawing.Image) As stdole.IPictureDisp
        Return CType(AxHost.GetIPictureDispFromPicture(image), stdole.IPictureDisp)

    End Function


    ' Accepts stdole.IPictureDisp as IPictureDisp
    Public Shared Function GetPictureFromIPictureDisp(ByVal pictureDisp As stdole.IPictureDisp) As System.Drawing.Image
        Return AxHost.GetPictureFromIPicture(pictureDisp)
    End Function

#End Region


End Class
