Imports System.Drawing

''' <summary>
''' Loads the shop logo from a PNG embedded in the assembly the first time Logo is read and keeps it
''' in module state. Any later read returns that same Image, or Nothing if the resource was missing
''' or could not be decoded.
''' </summary>
Public Module AppAssets
    Private Const LOGO_RESOURCE As String = "BrasavanPrint.Logo.png"

    Private _logo As Image = Nothing
    Private _logoCharge As Boolean = False

    Public ReadOnly Property Logo As Image
        Get
            If Not _logoCharge Then
                ' The flag is set before the load is tried, so a failed load is never retried and
                ' Logo keeps returning Nothing.
                _logoCharge = True
                Try
                    Using s As IO.Stream =
                    Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(LOGO_RESOURCE)
                        If s IsNot Nothing Then
                            Using original As Image = Image.FromStream(s)
                                ' The pixels are copied into a new Bitmap because an image made by
                                ' Image.FromStream needs its stream to stay open, and the stream
                                ' is disposed at the end of this Using block.
                                _logo = New Bitmap(original)
                            End Using
                        End If
                    End Using
                Catch
                    _logo = Nothing
                End Try
            End If
            Return _logo
        End Get
    End Property
End Module
