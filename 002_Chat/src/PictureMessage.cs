/// <summary>
/// 图片消息定义
/// </summary>
public class PictureMessage
{
    /// <summary>
    /// 图片结构体类型
    /// </summary>
    public struct Imgfile
    {
        /// <summary>
        /// 单据ID
        /// </summary>
        public long DayBookId;
        /// <summary>
        /// 批次数
        /// </summary>
        public int BatchId;
        /// <summary>
        /// 文件后缀
        /// </summary>
        public string Suffix;
        /// <summary>
        /// 文件编号
        /// </summary>
        public string FileName;
        /// <summary>
        /// 标识ID
        /// </summary>
        public string Identity;
        /// <summary>
        /// 文件夹索引
        /// </summary>
        public int FileIndex;
    }
    /// <summary>
    /// 批注
    /// </summary>
    public string Postil;
    /// <summary>
    /// 图片对象数组
    /// </summary>
    public Imgfile[] imgfiles;
    /// <summary>
    /// 构造函数
    /// </summary>
    /// <param name="imgnum">图片数量</param>
    public PictureMessage(int imgnum)
    {
        // The array length fixes how many pictures the message carries. Each entry starts as a
        // default struct with null strings and zero ids. A negative count throws.
        imgfiles = new Imgfile[imgnum];
    }
}
