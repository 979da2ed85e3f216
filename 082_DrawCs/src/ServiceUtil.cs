/*
 * Builds SOAP clients for the upload web service over BasicHttpBinding. Each method picks
 * Transport security when the Silverlight application was loaded over https, and no security
 * otherwise. This lets the calls follow the page's own protocol. Both methods raise the message
 * size limits so that large image payloads are accepted. GetDynamicClient uses the given URL as
 * is, while GetmyService resolves it relative to the application's source address.
 */
using System;
using System.ServiceModel;
using Draw_Cs.ServiceReference1;
using System.Net.NetworkInformation;
using System.Windows;
using System.Windows.Threading;
using System.Windows.Controls;

namespace Draw_Cs
{
    public class ServiceUtil
    {
        //此方法会根据是Silverlight本身使用的协议，来路由相应的绑定模式
        public static UpLoadFileSoapClient GetDynamicClient(string GetHostUrl)
        {
            BasicHttpBinding binding = new BasicHttpBinding(Application.Current.Host.Source.Scheme.Equals("https", StringComparison.InvariantCultureIgnoreCase) ? BasicHttpSecurityMode.Transport : BasicHttpSecurityMode.None);
            // 0x7fffffff equals Int32.MaxValue; both limits are set together so that a full-size
            // JPEG payload is not rejected by the default quota.
            binding.MaxReceivedMessageSize = 0x7fffffff;
            binding.MaxBufferSize = Int32.MaxValue;
            EndpointAddress address = new EndpointAddress(GetHostUrl);
            UpLoadFileSoapClient client = new UpLoadFileSoapClient(binding, address);
            return client;
        }
        public static UpLoadFileSoapClient GetmyService(string GetHostUrl)
        {
            BasicHttpBinding binding = null;
            if (Application.Current.Host.Source.Scheme.Equals("https", StringComparison.InvariantCultureIgnoreCase))
            {
                binding = new BasicHttpBinding(BasicHttpSecurityMode.Transport);
            }
            else
            {
                binding = new BasicHttpBinding(BasicHttpSecurityMode.None);
            }

            binding.MaxReceivedMessageSize = 0x7fffffff;
            binding.MaxBufferSize = Int32.MaxValue;
            // A relative path is resolved against the application's source: with a source of
            // /a/b/x.xap, "../UpLoadFile.asmx" gives /a/UpLoadFile.asmx.
            var address = new EndpointAddress(new Uri(Application.Current.Host.Source, GetHostUrl));
            UpLoadFileSoapClient client = new UpLoadFileSoapClient(binding, address);
            return client;
        }
    }
}
