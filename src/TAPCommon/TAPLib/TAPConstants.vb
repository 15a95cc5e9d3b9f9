' Groups the constants for image handling: file extensions, a document structure enum and an image
' format enum.
Namespace TAPCommon.TAPLib
Friend Class TAPConstants
    ''' <summary>
    ''' The extensions are upper case and have no leading dot, so code that compares them to a file
    ''' name must strip the dot and match case.
    ''' </summary>
    Public Const TIF_EXTENSION As String = "TIF"
    Public Const TIFF_EXTENSION As String = "TIFF"
    Public Const PCX_EXTENSION As String = "PCX"
    Public Const JPG_EXTENSION As String = "JPG"
    Public Const PDF_EXTENSION As String = "PDF"
    Public Const TXT_EXTENSION As String = "TXT"

    Enum DocumentStructure
        NONE
        SINGLE_PAGE
        MULTI_PAGE
        COMPOUND
        PDF
    End Enum

    ''' <summary>
    ''' The numbers line up with AC_IMAGE_TYPE in IData.vb, except for the none value.
    ''' </summary>
    Enum TAP_IMAGE_FORMAT
        TAP_FORMAT_MTIFF_G4 = 0
        TAP_FORMAT_MTIFF_G31D = 1
        TAP_FORMAT_MTIFF_RAW = 2
        TAP_FORMAT_MTIFF_G32D = 3
        TAP_FORMAT_MTIFF_TIFF2 = 4
        TAP_FORMAT_MTIFF_JPEG = 5
        TAP_FORMAT_TIFF_G4 = 6
        TAP_FORMAT_TIFF_G31D = 7
        TAP_FORMAT_TIFF_RAW = 8
        TAP_FORMAT_TIFF_G32D = 9
        TAP_FORMAT_TIFF_TIFF2 = 10
        TAP_FORMAT_TIFF_JPEG = 11
        TAP_FORMAT_PCX_PACKBYTES = 12
        TAP_FORMAT_BMP_PACKDIB = 13
        TAP_FORMAT_JPG_JPEG = 14
        TAP_FORMAT_CALS_G4 = 15

        ' Product formats:
        TAP_FORMAT_GALTARIX_PDF = 200

        'Standard PDF formats (for TAP version 4.01 and above):
        TAP_FORMAT_PDF_SINGLE = 995
        TAP_FORMAT_PDF_MULTI = 996
        TAP_FORMAT_PDF_JPEG = 997
        TAP_FORMAT_PDF_PCX = 998
        TAP_FORMAT_PDF = 999

        ''' <summary>
        ''' None is 10000 here but -1 in AC_IMAGE_TYPE, so this value does not survive a CType
        ''' between the two enums.
        ''' </summary>
        TAP_FORMAT_NONE = 10000
    End Enum

End Class
End Namespace
