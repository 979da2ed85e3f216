namespace GARRAVEX.Upload
{
    /// <summary>
    /// One uploaded file, the element type of UploadFileCollection. No code reads a member of it.
    /// </summary>
    public class UploadFile
    {
    }
}
