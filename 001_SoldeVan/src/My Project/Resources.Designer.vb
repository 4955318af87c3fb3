Namespace My.Resources

    'The pictures of My Project/Resources.resx, read through the project's resource manager.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("SoldeVan.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property SoldeVanFinal2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SoldeVanFinal2"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _3522154_business_finance_meter_performance_speed_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_3522154_business_finance_meter_performance_speed_icon"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _60861_social_windows_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_60861_social_windows_icon"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _7549945_messenger_chat_message_mail_email_icon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_7549945_messenger_chat_message_mail_email_icon"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_Apple_Messages_2697657__1_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_Apple_Messages_2697657__1_"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_Caucasian_boss_1315111() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_Caucasian_boss_1315111"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_Paul_26_2534303__1_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_Paul_26_2534303__1_"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_Send_27878() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_Send_27878"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_barcode_40683() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_barcode_40683"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_desktop_computer_45448__2_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_desktop_computer_45448__2_"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_mail_inbox_45445__1_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_mail_inbox_45445__1_"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_pay_pall_social_media_logo_2215355() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_pay_pall_social_media_logo_2215355"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property iconfinder_system_log_out_23618() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("iconfinder_system_log_out_23618"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_service_48() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_service_48"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_Help_Circle_Blue_34225() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_Help_Circle_Blue_34225"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_browser_2581820() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_browser_2581820"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_button_blue_repeat_40719() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_button_blue_repeat_40719"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_cloud_328020() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_cloud_328020"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_email_envelope_letter_mail_message__90_885678() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_email_envelope_letter_mail_message__90_885678"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_facebook_410527__2_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_facebook_410527__2_"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_food_drink_cocktail_wine_glass_outing_drink_glyph_7633121() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_food_drink_cocktail_wine_glass_outing_drink_glyph_7633121"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_human_folder_locked_25163() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_human_folder_locked_25163"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_security_unlock_48800() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_security_unlock_48800"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property if_youtube_square_color_107040__1_() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("if_youtube_square_color_107040__1_"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
