' WPF binding converter that decodes a Base64 string into a BitmapImage, falling back to a
' placeholder image from the SunCalendar assembly when conversion fails; converting back is not
' supported.
Imports System.Windows.Data
Imports System.Windows.Media.Imaging

Public Class ImageConvertor
  Implements IValueConverter

  Public Function Convert(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert

    Try
      Dim vAks() As Byte
      ' A non-string value that cannot be cast, a null value or invalid Base64 all throw here and
      ' reach the fallback.
      vAks = System.Convert.FromBase64String(CType(value, String))

      Dim bitmapImage = New BitmapImage()
      ' StreamSource must be set between BeginInit and EndInit.
      bitmapImage.BeginInit()
      bitmapImage.StreamSource = New System.IO.MemoryStream(vAks)
      bitmapImage.EndInit()

      Return bitmapImage

    Catch ex As Exception
      Return New BitmapImage(New System.Uri("/SunCalendar;component/Images/ShomarehBedoonAks.png", UriKind.Relative))
    End Try

  End Function

  Public Function ConvertBack(value As Object, targetType As System.Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
    ' A binding that writes values back from the target would throw here.
    Throw New NotImplementedException()
  End Function
End Class
