Namespace SyreRa.EDGE

    ''' <summary>
    ''' The print document the well construction tab drops on its form: the shared EDGE print
    ''' document, so the well diagram can be previewed and turned into snapshot streams.
    ''' </summary>
    Public Class ucEDGEPrintDocument
        Inherits SyreRa.EDGE.Extra.Controls.EDGEPrintDocument

    End Class

End Namespace
