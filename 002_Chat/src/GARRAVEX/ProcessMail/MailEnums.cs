// The process-mail codes 225's processtrace names (no file holds them): MailTo's MailType (11 ordered,
// as 196 reads it), ProcessState (0 not yet reached, 1 in progress, 2 finished: as 003's NewMail, 160 and
// 152 read them; 办结 finishes the open ones), IsAnswer and SMS, numbered in the order processtrace lists them.
namespace GARRAVEX.ProcessMail
{
    public enum MailTypes { mt_together = 0, mt_ordered = 11 }
    public enum MailState { ms_processing = 0, ms_already_process = 1, ms_processed = 2 }
    public enum Cls_IsAnswer { IA_NOTUSED = 0, IA_NORMAL = 1, IA_OVERTIME = 2, IA_EVERYDAY = 3, IA_CANCEL = 4 }
    public enum SmsType { st_notuse = 0, st_notice = 1, st_reply = 2, st_noticed = 3, st_replied = 4 }
}
