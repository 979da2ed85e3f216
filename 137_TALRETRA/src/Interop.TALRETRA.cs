#pragma warning disable CS1591

namespace TALRETRA
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// 클래스 ITALRETRAXEvents 이벤트를 수신할 도우미 클래스입니다.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None)]
    [System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class ITALRETRAXEvents_SinkHelper : ITALRETRAXEvents
    {
        #region ITALRETRAXEvents_Sink members
        /// <summary>
        /// Each event has one delegate field, and a null field means that event is dropped. The
        /// fields are public, so the owner assigns or replaces them directly. A combined delegate
        /// runs each of its targets in order when the event fires.
        /// </summary>
        public ITALRETRAXEvents_OnActivateEventHandler m_OnActivateDelegate;

        public ITALRETRAXEvents_OnClickEventHandler m_OnClickDelegate;

        public ITALRETRAXEvents_OnCreateEventHandler m_OnCreateDelegate;

        public ITALRETRAXEvents_OnDblClickEventHandler m_OnDblClickDelegate;

        public ITALRETRAXEvents_OnDestroyEventHandler m_OnDestroyDelegate;

        public ITALRETRAXEvents_OnDeactivateEventHandler m_OnDeactivateDelegate;

        public ITALRETRAXEvents_OnKeyPressEventHandler m_OnKeyPressDelegate;

        public ITALRETRAXEvents_OnPaintEventHandler m_OnPaintDelegate;

        public ITALRETRAXEvents_OnCallInEventHandler m_OnCallInDelegate;

        public ITALRETRAXEvents_OnCallOutEventHandler m_OnCallOutDelegate;

        public ITALRETRAXEvents_OnRecFileEventHandler m_OnRecFileDelegate;

        public ITALRETRAXEvents_OnConnectEventHandler m_OnConnectDelegate;

        public ITALRETRAXEvents_OnDisConnectEventHandler m_OnDisConnectDelegate;

        public ITALRETRAXEvents_OnNoAnswerEventHandler m_OnNoAnswerDelegate;

        public ITALRETRAXEvents_OnFilePlayEndEventHandler m_OnFilePlayEndDelegate;

        public ITALRETRAXEvents_OnLeaveMessageEventHandler m_OnLeaveMessageDelegate;

        public ITALRETRAXEvents_OnPlayClickEventHandler m_OnPlayClickDelegate;

        public ITALRETRAXEvents_OnHookOffEventHandler m_OnHookOffDelegate;

        public ITALRETRAXEvents_OnRingEventHandler m_OnRingDelegate;

        public ITALRETRAXEvents_OnHookOnEventHandler m_OnHookOnDelegate;

        public ITALRETRAXEvents_OnFaxFinishedEventHandler m_OnFaxFinishedDelegate;

        /// <summary>
        /// Set to zero in the constructor and not read or changed by any method of this class.
        /// Because it is public, code outside the class can store a value in it.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// The methods below are called by the control through ITALRETRAXEvents, and each passes
        /// its arguments unchanged to the stored delegate. An exception thrown by a handler is not
        /// caught here, so it goes back to the caller.
        /// </summary>
        public void OnActivate()
        {
            // The null check makes an event with no handler a no-op rather than a
            // NullReferenceException. Every forwarding method below follows the same pattern.
            if (m_OnActivateDelegate != null) m_OnActivateDelegate();
        }

        public void OnClick()
        {
            if (m_OnClickDelegate != null) m_OnClickDelegate();
        }

        public void OnCreate()
        {
            if (m_OnCreateDelegate != null) m_OnCreateDelegate();
        }

        public void OnDblClick()
        {
            if (m_OnDblClickDelegate != null) m_OnDblClickDelegate();
        }

        public void OnDestroy()
        {
            if (m_OnDestroyDelegate != null) m_OnDestroyDelegate();
        }

        public void OnDeactivate()
        {
            if (m_OnDeactivateDelegate != null) m_OnDeactivateDelegate();
        }

        public void OnKeyPress(ref short a)
        {
            // Because a is passed by ref, a value the handler writes to it replaces the one the
            // caller sees when this method returns. With no handler set, a comes back unchanged.
            if (m_OnKeyPressDelegate != null) m_OnKeyPressDelegate(ref a);
        }

        public void OnPaint()
        {
            if (m_OnPaintDelegate != null) m_OnPaintDelegate();
        }

        public void OnCallIn(string a, string b)
        {
            if (m_OnCallInDelegate != null) m_OnCallInDelegate(a, b);
        }

        public void OnCallOut(string a, string b)
        {
            if (m_OnCallOutDelegate != null) m_OnCallOutDelegate(a, b);
        }

        public void OnRecFile(string a, string b, string c, int d, int e, string f)
        {
            if (m_OnRecFileDelegate != null) m_OnRecFileDelegate(a, b, c, d, e, f);
        }

        public void OnConnect(string a)
        {
            if (m_OnConnectDelegate != null) m_OnConnectDelegate(a);
        }

        public void OnDisConnect(string a)
        {
            if (m_OnDisConnectDelegate != null) m_OnDisConnectDelegate(a);
        }

        public void OnNoAnswer(string a, string b)
        {
            if (m_OnNoAnswerDelegate != null) m_OnNoAnswerDelegate(a, b);
        }

        public void OnFilePlayEnd()
        {
            if (m_OnFilePlayEndDelegate != null) m_OnFilePlayEndDelegate();
        }

        public void OnLeaveMessage(string a, string b, string c, int d, string e)
        {
            if (m_OnLeaveMessageDelegate != null) m_OnLeaveMessageDelegate(a, b, c, d, e);
        }

        public void OnPlayClick(ref string a, ref string b)
        {
            // Both strings are passed by ref, so the caller gets back whatever the handler assigns
            // to a or b. If no handler is set, they return as they came in.
            if (m_OnPlayClickDelegate != null) m_OnPlayClickDelegate(ref a, ref b);
        }

        public void OnHookOff(string a, string b)
        {
            if (m_OnHookOffDelegate != null) m_OnHookOffDelegate(a, b);
        }

        public void OnRing(string a, string b)
        {
            if (m_OnRingDelegate != null) m_OnRingDelegate(a, b);
        }

        public void OnHookOn(string a, string b)
        {
            if (m_OnHookOnDelegate != null) m_OnHookOnDelegate(a, b);
        }

        public void OnFaxFinished(string a, string b, string c, int d, string e, int f)
        {
            if (m_OnFaxFinishedDelegate != null) m_OnFaxFinishedDelegate(a, b, c, d, e, f);
        }

        #endregion

        #region ITALRETRAXEvents_SinkHelper's constructor and finalizer

        /// <summary>
        /// Internal, so only code in this assembly can create a sink. Every assignment below
        /// matches the field's default value, so a new instance has no handlers and a cookie of 0
        /// until its owner sets them.
        /// </summary>
        internal ITALRETRAXEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnActivateDelegate = null;
            m_OnClickDelegate = null;
            m_OnCreateDelegate = null;
            m_OnDblClickDelegate = null;
            m_OnDestroyDelegate = null;
            m_OnDeactivateDelegate = null;
            m_OnKeyPressDelegate = null;
            m_OnPaintDelegate = null;
            m_OnCallInDelegate = null;
            m_OnCallOutDelegate = null;
            m_OnRecFileDelegate = null;
            m_OnConnectDelegate = null;
            m_OnDisConnectDelegate = null;
            m_OnNoAnswerDelegate = null;
            m_OnFilePlayEndDelegate = null;
            m_OnLeaveMessageDelegate = null;
            m_OnPlayClickDelegate = null;
            m_OnHookOffDelegate = null;
            m_OnRingDelegate = null;
            m_OnHookOnDelegate = null;
            m_OnFaxFinishedDelegate = null;
        }
        #endregion
    }

}
#pragma warning restore CS1591
