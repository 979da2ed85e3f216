using System;
using System.Web;
namespace GARRAVEXLibrary
{
    /// <summary>
    /// 批量修改的类型
    /// </summary>
    public enum BatchUpdate_Type
    {
        /// <summary>
        /// 覆盖式修改
        /// </summary>
        Over = 1,
        /// <summary>
        /// 清除式修改
        /// </summary>
        Remove = 2
    }
    /// <summary>
    /// 对象集合（合集的时候用的到）
    /// </summary>
    public struct PageDate
    {
        /// <summary>
        /// 数据
        /// </summary>
        public Object Date_Table;
        /// <summary>
        /// 数据总数
        /// </summary>
        public int DataCount;
        /// <summary>
        /// 总页数
        /// </summary>
        public int PageCount;
        /// <summary>
        /// 当前页码
        /// </summary>
        public int PageIndex;
    }

}
