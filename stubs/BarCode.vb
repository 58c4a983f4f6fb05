' Stand-in for the outside barcode component (namespace BarCode) that MakeNewPage in
' FRM_DL15_001 uses to draw the QR code of a slip's DATA_NO. Written from this program's
' callers, not from the maker's documentation. The QR code itself is made by QRCoder.
Namespace BarCode

    Public Enum BarCodeType
        QR
    End Enum

    ''' <summary>QR code model. QRCoder makes Model 2 codes.</summary>
    Public Enum QRModel
        Model2
    End Enum

    ''' <summary>Unit of a size: pixels at DpiX/DpiY, or centimetres.</summary>
    Public Enum Unit
        Pixcel
        Centimeter
    End Enum

    Public Class BarCode
        Public Property [Type] As BarCodeType = BarCodeType.QR
        Public Property QRModel As Global.BarCode.QRModel = Global.BarCode.QRModel.Model2
        Public Property Unit As Global.BarCode.Unit = Global.BarCode.Unit.Pixcel
        Public Property DpiX As Integer = 96
        Public Property DpiY As Integer = 96
        ''' <summary>Module size in pixels at DpiX/DpiY.</summary>
        Public Property Element As Integer = 1
        Public Property Value As String = ""

        Private Function GetModuleCount() As Integer
            Using objData As QRCoder.QRCodeData = New QRCoder.QRCodeGenerator().CreateQrCode(Value, QRCoder.QRCodeGenerator.ECCLevel.M)
                ' ModuleMatrix holds a quiet zone of four modules on each side, which the image leaves out.
                Return objData.ModuleMatrix.Count - 8
            End Using
        End Function

        ''' <summary>Size of the code (without quiet zone) in the given unit.</summary>
        Public Function GetScaleSize(ByVal PI_Unit As Global.BarCode.Unit) As SizeF
            Dim dblPixel As Double = GetModuleCount() * Element
            If PI_Unit = Global.BarCode.Unit.Centimeter Then
                Return New SizeF(CSng(dblPixel / DpiX * 2.54), CSng(dblPixel / DpiY * 2.54))
            End If
            Return New SizeF(CSng(dblPixel), CSng(dblPixel))
        End Function

        ''' <summary>The QR code of Value, Element pixels a module, in the given image format.</summary>
        Public Function GetBarCodeImage(ByVal PI_Format As System.Drawing.Imaging.ImageFormat) As Image
            Using objData As QRCoder.QRCodeData = New QRCoder.QRCodeGenerator().CreateQrCode(Value, QRCoder.QRCodeGenerator.ECCLevel.M)
                Using objBmp As Bitmap = New QRCoder.QRCode(objData).GetGraphic(Element, Color.Black, Color.White, False)
                    objBmp.SetResolution(DpiX, DpiY)
                    Dim objStream As New MemoryStream
                    objBmp.Save(objStream, PI_Format)
                    Return Image.FromStream(objStream)
                End Using
            End Using
        End Function
    End Class

End Namespace
