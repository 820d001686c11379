Namespace MSOffice.Shared

    ''' <summary>
    ''' Shapes.AddCallout receives one of these; ExcelTests passes msoCalloutTwo and counts the
    ''' shape it adds.
    ''' </summary>
    Public Enum MsoCalloutType
        msoCalloutMixed = -2
        msoCalloutOne = 1
        msoCalloutTwo = 2
        msoCalloutThree = 3
        msoCalloutFour = 4
    End Enum

    Public Enum MsoPictureCompress
        msoPictureCompressDocDefault = -1
        msoPictureCompressFalse = 0
        msoPictureCompressTrue = 1
    End Enum

End Namespace
