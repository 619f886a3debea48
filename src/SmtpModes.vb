''' <summary>
''' Stored by number (see SmtpSettings), so the order of the members must not change.
''' </summary>
Friend Enum SmtpSecurityMode
    none_porta25 = 0
    tls = 1
    ssl = 2
End Enum

Friend Enum SmtpAuthType
    noauth = 0
    PLAIN = 1
    LOGIN = 2
    CRAM_MD5 = 3
    XOAUTH2 = 4
End Enum
