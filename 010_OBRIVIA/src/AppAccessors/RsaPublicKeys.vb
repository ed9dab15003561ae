Imports OBRIVIA
Namespace Global.AppAccessors

    Friend Module RsaPublicKeys

        ''' <summary>
        ''' Contains only the modulus and exponent, so it can verify signatures but not create them.
        ''' </summary>
        Public Const PublicKeyXml As String = "<RSAKeyValue><Modulus>pJBjd4p/OCAC1yuo3xbJ1Dw+xxvYOToRVqWPSxh383b1ya2cU1KfTGTGWNUDvo7ZPjYyV66Krx0H5bmIdn7nwmrjBa/a/kjpPfqtiG0BerTXCt5cCvd8QwytBDcF5eG1apnhUFwHownzuDu0+IFpTvV6VWtrRzHFMoLmQmhXhM0=</Modulus><Exponent>AQAB</Exponent></RSAKeyValue>"

    End Module

End Namespace
