/*
 * Declares a disposable interface that exposes only a read-only Uguid string.
 */
using System;
using System.Data.SqlClient;
using ZaltaTro;
using Chat.ChatCls;

namespace Chat.ChatCls
{
    public interface IMemBox : IDisposable
    {
        string Uguid { get; }
    }
}
