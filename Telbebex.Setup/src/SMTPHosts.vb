Imports System.Net.Mail

''' <summary>
''' Keeps a lazily built, shared table of preset outgoing-mail servers. Each entry pairs a mail
''' domain with an SmtpClient that carries host, port and SSL flag.
''' </summary>
Public Class SMTPHosts

#Region "Properties"

    ''' <summary>
    ''' Stays Nothing until Hosts is first read; after that the same list is kept for the life of
    ''' the process.
    ''' </summary>
    Private Shared m_Hosts As List(Of SMTPHost) = Nothing

#End Region

#Region "Public Properties"


    ''' <summary>
    ''' The first read builds all 23 entries in this order. Later reads return the same List object,
    ''' so a caller that adds, removes or edits entries changes what every other caller sees.
    ''' </summary>
    Public Shared ReadOnly Property Hosts() As List(Of SMTPHost)
        Get
            If m_Hosts Is Nothing Then
                m_Hosts = New List(Of SMTPHost)
                ' Port 587 with EnableSsl True fits the EmailSettings path that reads the 220
                ' greeting in plain text and then upgrades with STARTTLS.
                m_Hosts.Add(New SMTPHost With {
                                    .Name = "gmail.com",
                                    .Smtp = New SmtpClient() With {
                                                .Host = "smtp.gmail.com",
                                                .Port = 587,
                                                .EnableSsl = True
                                            }
                            })

                ' This entry and the next use one host and port, so two domains map to the same
                ' server while each keeps its own SmtpClient instance.
                m_Hosts.Add(New SMTPHost With {
                                    .Name = "yahoo.com",
                                    .Smtp = New SmtpClient() With {
                                                .Host = "smtp.mail.yahoo.com",
                                                .Port = 587,
                                                .EnableSsl = True
                                            }
                            })

                ' Editing this entry's SmtpClient does not affect the previous entry, even though
                ' their values are identical.
                m_Hosts.Add(New SMTPHost With {
                                    .Name = "yahoo.co.uk",
                                    .Smtp = New SmtpClient() With {
                                                .Host = "smtp.mail.yahoo.com",
                                                .Port = 587,
                                                .EnableSsl = True
                                            }
                            })

                ' Shares its host and port with the entry two places below.
                m_Hosts.Add(New SMTPHost With {
                                    .Name = "hotmail.com",
                                    .Smtp = New SmtpClient() With {
                                                .Host = "smtp.live.com",
                                                .Port = 587,
                                                .EnableSsl = True
                                            }
                            })

                ' Its host differs from its neighbours', so a server cannot be inferred from
                ' nearby entries.
                m_Hosts.Add(New SMTPHost With {
                                    .Name = "outlook.com",
                                    .Smtp = New SmtpClient() With {
                                                .Host = "smtp-mail.outlook.com",
                                                .Port = 587,
                                                .EnableSsl = True
                                            }
                            })

                ' Same host and port as the entry two places above.
                m_Hosts.Add(New SMTPHost With {
                                    .Name = "live.com",
                                    .Smtp = New SmtpClient() With {
                                                .Host = "smtp.live.com",
                                                .Port = 587,
                                                .EnableSsl = True
                                            }
                            })

                ' Port 465: in EmailSettings this port alone selects the implicit-TLS path, where
                ' the handshake happens before any greeting.
                m_Hosts.Add(New SMTPHost With {
                                    .Name = "abv.bg",
                                    .Smtp = New SmtpClient() With {
                                                .Host = "smtp.abv.bg",
                                                .Port = 465,
                                                .EnableSsl = True
                                            }
                            })

                ' Back to 587, so the plain greeting followed by STARTTLS applies.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "dir.bg",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "mail.dir.bg",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' The second entry on port 465; like the other one, it needs TLS from the first
                ' byte.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "mail.bg",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.mail.bg",
                                               .Port = 465,
                                               .EnableSsl = True
                                           }
                           })

                ' This entry and the next two share one host and port.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "mail.ru",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.mail.ru",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' Reuses the host of the previous entry.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "inbox.ru",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.mail.ru",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' The last of the three domains mapped to that shared host.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "list.ru",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.mail.ru",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' Uses its own host rather than the shared host above, so related-looking domains
                ' do not always share a server.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "bk.ru",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.bk.ru",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                            })

                ' Follows the common pattern of "smtp." in front of the Name.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "yandex.ru",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.yandex.ru",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' The host's top-level domain differs from the Name's, so a host cannot be derived
                ' by putting "smtp." in front of Name. The same host appears again further down.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "live.ru",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.yandex.ua",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' Port 587 with SSL, using the common host pattern.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "rambler.ru",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.rambler.ru",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' Port 2525 is not 465, so EmailSettings treats it like 587: a plain greeting,
                ' then STARTTLS when SSL is on.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "qip.ru",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.qip.ru",
                                               .Port = 2525,
                                               .EnableSsl = True
                                           }
                           })


                ' The host prefix is "post." instead of "smtp.", another case where the server
                ' name must come from this table.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "mail.kz",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "post.mail.kz",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' Port 587 with SSL, host built from the Name.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "ukr.net",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.ukr.net",
                                                .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' The host is "smtp." plus the Name.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "i.ua",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.i.ua",
                                                .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' Same host as the entry above whose top-level domain differs, now under a Name
                ' that matches the host.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "yandex.ua",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.yandex.ua",
                                                .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' The last entry with SSL on; every entry before the final one sets EnableSsl
                ' True.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "bigmir.net",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "smtp.bigmir.net",
                                               .Port = 587,
                                               .EnableSsl = True
                                           }
                           })

                ' The only entry on port 25 with SSL off. With EmailSettings.SSL False, the check
                ' skips STARTTLS and sends AUTH LOGIN and the base64 credentials unencrypted.
                m_Hosts.Add(New SMTPHost With {
                                   .Name = "telbebex.net",
                                   .Smtp = New SmtpClient() With {
                                               .Host = "mailsrv.telbebex.net",
                                               .Port = 25,
                                               .EnableSsl = False
                                           }
                           })
            End If

            ' The list is rebuilt only while the field is Nothing, so a list a caller has emptied
            ' is still returned as is.
            Return m_Hosts
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Plain holder for one table row. Public fields mean no validation, and an instance made without
''' an initializer has both fields Nothing.
''' </summary>
Public Class SMTPHost

#Region "Public Fields"

    ''' <summary>
    ''' A bare domain with no '@'; each Name in the table is unique.
    ''' </summary>
    Public Name As String
    ''' <summary>
    ''' The table sets only Host, Port and EnableSsl on it; no credentials are assigned here.
    ''' </summary>
    Public Smtp As SmtpClient

#End Region

End Class
