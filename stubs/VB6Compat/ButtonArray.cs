// Stand-in for Microsoft.VisualBasic.Compatibility's VB6.ButtonArray, the members 263_runInst's
// Form1 calls: a VB6 control array of buttons. SetIndex puts a button in at an index, the array
// raises Click for a click on any of them (the button as sender), GetIndex gives a button's index
// and the indexer the button at one.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public class ButtonArray : Component, ISupportInitialize
    {
        readonly Dictionary<short, Button> _buttons = new Dictionary<short, Button>();

        public ButtonArray() { }
        public ButtonArray(IContainer container) { container.Add(this); }

        public event EventHandler Click;

        public void SetIndex(Button o, short index)
        {
            _buttons[index] = o;
            o.Click += (sender, e) => Click?.Invoke(sender, e);
        }

        public short GetIndex(Button o)
        {
            foreach (var pair in _buttons)
                if (pair.Value == o) return pair.Key;
            return -1;
        }

        public Button this[short index] => _buttons[index];

        public void BeginInit() { }
        public void EndInit() { }
    }
}
