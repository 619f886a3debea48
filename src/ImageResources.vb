Imports DevExpress.Utils.Svg

''' <summary>
''' Stand-in for the program's hidden images: every member gives a blank placeholder.
''' </summary>
Friend NotInheritable Class ImageResources

    Private Shared Function Blank() As Image
        Return New Bitmap(32, 32)
    End Function

    Friend Shared Function qd() As Image
        Return Blank()
    End Function
    Friend Shared Function qe() As Image
        Return Blank()
    End Function
    Friend Shared Function qf() As Image
        Return Blank()
    End Function
    Friend Shared Function qg() As SvgImage
        Return New SvgImage()
    End Function
    Friend Shared Function qi() As Image
        Return Blank()
    End Function
    Friend Shared Function qj() As Image
        Return Blank()
    End Function
    Friend Shared Function qk() As Image
        Return Blank()
    End Function
    Friend Shared Function qm() As Image
        Return Blank()
    End Function
    Friend Shared Function qn() As Image
        Return Blank()
    End Function

    Friend Shared ReadOnly Property storeadmin_32 As Image
        Get
            Return Blank()
        End Get
    End Property

    Friend Shared ReadOnly Property dialog_cancel_2_32 As Image
        Get
            Return Blank()
        End Get
    End Property

    ''' <summary>
    ''' The licence public key is hidden too; there is none to give.
    ''' </summary>
    Friend Shared Function PublicKeyPem() As Byte()
        Return New Byte() {}
    End Function

End Class
