Namespace My.Resources

    ''' <summary>
    ''' The library's images, one per name the code uses. The art is missing, so each is a blank
    ''' (transparent) placeholder of the size its name gives.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private Function Bos(boyut As Integer) As Global.System.Drawing.Bitmap
            Return New Global.System.Drawing.Bitmap(boyut, boyut)
        End Function

        Friend ReadOnly Property calculator16 As Global.System.Drawing.Bitmap
            Get
                Return Bos(16)
            End Get
        End Property
        Friend ReadOnly Property copy16 As Global.System.Drawing.Bitmap
            Get
                Return Bos(16)
            End Get
        End Property
        Friend ReadOnly Property savelayout16 As Global.System.Drawing.Bitmap
            Get
                Return Bos(16)
            End Get
        End Property
        Friend ReadOnly Property refreshallpivottable_16x16 As Global.System.Drawing.Bitmap
            Get
                Return Bos(16)
            End Get
        End Property
        Friend ReadOnly Property information_16x16 As Global.System.Drawing.Bitmap
            Get
                Return Bos(16)
            End Get
        End Property
        Friend ReadOnly Property basarili As Global.System.Drawing.Bitmap
            Get
                Return Bos(32)
            End Get
        End Property
        Friend ReadOnly Property basarisiz As Global.System.Drawing.Bitmap
            Get
                Return Bos(32)
            End Get
        End Property
        Friend ReadOnly Property uyari As Global.System.Drawing.Bitmap
            Get
                Return Bos(32)
            End Get
        End Property
        Friend ReadOnly Property Telefon24 As Global.System.Drawing.Bitmap
            Get
                Return Bos(24)
            End Get
        End Property
        Friend ReadOnly Property Ziyaret24 As Global.System.Drawing.Bitmap
            Get
                Return Bos(24)
            End Get
        End Property
        Friend ReadOnly Property Not24 As Global.System.Drawing.Bitmap
            Get
                Return Bos(24)
            End Get
        End Property
        Friend ReadOnly Property Mail24 As Global.System.Drawing.Bitmap
            Get
                Return Bos(24)
            End Get
        End Property
        Friend ReadOnly Property Close24 As Global.System.Drawing.Bitmap
            Get
                Return Bos(24)
            End Get
        End Property
        Friend ReadOnly Property connected24 As Global.System.Drawing.Bitmap
            Get
                Return Bos(24)
            End Get
        End Property
        Friend ReadOnly Property MailGelen24 As Global.System.Drawing.Bitmap
            Get
                Return Bos(24)
            End Get
        End Property
        Friend ReadOnly Property MailGiden24 As Global.System.Drawing.Bitmap
            Get
                Return Bos(24)
            End Get
        End Property
        Friend ReadOnly Property svgbasarili As Global.DevExpress.Utils.Svg.SvgImage
            Get
                Return New Global.DevExpress.Utils.Svg.SvgImage()
            End Get
        End Property
        Friend ReadOnly Property svgbasarisiz As Global.DevExpress.Utils.Svg.SvgImage
            Get
                Return New Global.DevExpress.Utils.Svg.SvgImage()
            End Get
        End Property
        Friend ReadOnly Property svgbilgi As Global.DevExpress.Utils.Svg.SvgImage
            Get
                Return New Global.DevExpress.Utils.Svg.SvgImage()
            End Get
        End Property
    End Module
End Namespace
