// The process-mail codes 225's processtrace names (no file holds them): MailTo's MailType (11 ordered,
// as 196 reads it), ProcessState (0 to do, 1 done, 11 overdue: the stand-in's UpdateProcessState),
// IsAnswer and SMS, numbered in the order processtrace lists them.
namespace GARRAVEX.ProcessMail
{
    public enum MailTypes { mt_together = 0, mt_ordered = 11 }
    public enum MailState { ms_processing = 0, ms_processed = 1, ms_already_process = 11 }
    public enum Cls_IsAnswer { IA_NOTUSED = 0, IA_NORMAL = 1, IA_OVERTIME = 2, IA_EVERYDAY = 3, IA_CANCEL = 4 }
    public enum SmsType { st_notuse = 0, st_notice = 1, st_reply = 2, st_noticed = 3, st_replied = 4 }
}
