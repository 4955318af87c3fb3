Partial Module Module1

    ''' <summary>
    ''' The suite starts the program to do one job: its one argument names the routine to run. The
    ''' servers, accounts and folders the routines read come from My.Settings (Dalritia.exe.config).
    ''' </summary>
    Sub Main(ByVal args() As String)
        With My.Settings
            Upd_Server = .Upd_Server : Upd_User = .Upd_User : Upd_Pass = .Upd_Pass
            Upd_folder = .Upd_folder : Upd_Port = .Upd_Port
            Upd_T_Server = .Upd_T_Server : Upd_T_User = .Upd_T_User : Upd_T_Pass = .Upd_T_Pass : Upd_T_Port = .Upd_T_Port
            tmk_server = .tmk_server : tmk_user = .tmk_user : tmk_pass = .tmk_pass
            tmk_serverT = .tmk_serverT : tmk_userT = .tmk_userT
            actV_folder = .actV_folder
            Ymsg_Server = .Ymsg_Server : Ymsg_User = .Ymsg_User : Ymsg_Pass = .Ymsg_Pass : Ymsg_folder = .Ymsg_folder
            yp_rep_folder = .yp_rep_folder
            cloud_Server = .cloud_Server : cloud_User = .cloud_User : cloud_Pass = .cloud_Pass
            fcust = .fcust : fprg = .fprg : xdata_b = .xdata_b : xmsg_form = .xmsg_form
        End With
        Select Case If(args.Length > 0, args(0), "")
            Case "new_update" : new_update()
            Case "chk_update" : chk_update()
            Case "dwn_update" : dwn_update()
            Case "chk_update_T" : chk_update_T()
            Case "down_report" : down_report()
            Case "chk_msg2" : chk_msg2()
            Case "back_cluod" : back_cluod()
            Case "sale_table" : sale_table()
            Case "clean_hd" : clean_hd()
            Case "send_err" : send_err()
            Case "send_errNN" : send_errNN()
            Case "do_activat2" : do_activat2(0)
            Case "rec_avi" : rec_avi.ShowDialog()
        End Select
    End Sub

End Module
