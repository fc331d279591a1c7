// Stand-in part of Microsoft.VisualBasic.Compatibility: VB6 control arrays. Each array holds its controls by
// index (SetIndex, GetIndex, Item, Count, LBound, UBound), creates new elements like its first one (Load), and
// raises, with the control as sender, the events of its controls that the forms handle with
// "Handles array.Event".
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public abstract class BaseControlArray<T> : Component, ISupportInitialize, IEnumerable where T : Component
    {
        readonly SortedDictionary<short, T> items = new SortedDictionary<short, T>();
        readonly HashSet<T> hooked = new HashSet<T>();

        protected BaseControlArray() { }

        protected BaseControlArray(IContainer Container)
        {
            Container.Add(this);
        }

        public void BeginInit() { }
        public void EndInit() { }

        public T this[short Index]
        {
            get
            {
                if (!items.TryGetValue(Index, out T item)) throw new IndexOutOfRangeException("No element " + Index + " in the control array.");
                return item;
            }
        }

        public short GetIndex(T o)
        {
            foreach (var kv in items)
                if (ReferenceEquals(kv.Value, o)) return kv.Key;
            throw new ArgumentException("The object is not an element of the control array.");
        }

        public void SetIndex(T o, short Index)
        {
            ResetIndex(o);
            items[Index] = o;
            if (hooked.Add(o)) HookUpEvents(o);
        }

        public void ResetIndex(T o)
        {
            foreach (var kv in items)
                if (ReferenceEquals(kv.Value, o)) { items.Remove(kv.Key); break; }
        }

        public short Count() { return (short)items.Count; }

        public short LBound()
        {
            foreach (var k in items.Keys) return k;
            return 0;
        }

        public short UBound()
        {
            short u = -1;
            foreach (var k in items.Keys) u = k;
            return u;
        }

        public IEnumerator GetEnumerator() { return items.Values.GetEnumerator(); }

        protected T First
        {
            get { foreach (var v in items.Values) return v; throw new InvalidOperationException("The control array is empty."); }
        }

        protected bool Contains(short Index) { return items.ContainsKey(Index); }

        // Forwards the events of a new element to the array's own events.
        protected abstract void HookUpEvents(T o);
    }

    /// <summary>
    /// Only Load is here: the library's arrays also have Unload, so an element loaded at run time
    /// leaves the array only through ResetIndex.
    /// </summary>
    public abstract class ControlArray<T> : BaseControlArray<T> where T : Control, new()
    {
        protected ControlArray() { }
        protected ControlArray(IContainer Container) : base(Container) { }

        // VB6's Load: a new, hidden element beside the first one, with the properties set on it.
        public void Load(short Index)
        {
            if (Contains(Index)) throw new InvalidOperationException("Element " + Index + " is already loaded.");
            T template = First;
            var c = new T();
            foreach (PropertyDescriptor p in TypeDescriptor.GetProperties(template, new Attribute[] { BrowsableAttribute.Yes }))
            {
                if (p.IsReadOnly || p.Name == "Name" || p.Name == "Visible" || p.Name == "TabIndex" || p.Name == "Location" || p.Name == "Size") continue;
                if (p.SerializationVisibility == DesignerSerializationVisibility.Hidden || !p.ShouldSerializeValue(template)) continue;
                p.SetValue(c, p.GetValue(template));
            }
            c.Bounds = template.Bounds;
            c.Visible = false;
            c.Name = template.Name + "_" + Index;
            template.Parent?.Controls.Add(c);
            SetIndex(c, Index);
        }
    }

    public class TextBoxArray : ControlArray<TextBox>
    {
        public TextBoxArray() { }
        public TextBoxArray(IContainer Container) : base(Container) { }

        /// <summary>
        /// Only these TextBox events are forwarded; the library's TextBoxArray also raises the
        /// control's other events, such as MouseUp.
        /// </summary>
        public event EventHandler Click, DoubleClick, Enter, Leave, TextChanged;
        public event KeyEventHandler KeyDown, KeyUp;
        public event KeyPressEventHandler KeyPress;
        public event MouseEventHandler MouseDown;

        protected override void HookUpEvents(TextBox o)
        {
            o.Click += (s, e) => Click?.Invoke(s, e);
            o.DoubleClick += (s, e) => DoubleClick?.Invoke(s, e);
            o.Enter += (s, e) => Enter?.Invoke(s, e);
            o.Leave += (s, e) => Leave?.Invoke(s, e);
            o.TextChanged += (s, e) => TextChanged?.Invoke(s, e);
            o.KeyDown += (s, e) => KeyDown?.Invoke(s, e);
            o.KeyUp += (s, e) => KeyUp?.Invoke(s, e);
            o.KeyPress += (s, e) => KeyPress?.Invoke(s, e);
            o.MouseDown += (s, e) => MouseDown?.Invoke(s, e);
        }
    }

    public class ButtonArray : ControlArray<Button>
    {
        public ButtonArray() { }
        public ButtonArray(IContainer Container) : base(Container) { }

        /// <summary>
        /// A button's other events, such as MouseUp or KeyPress, are not forwarded here, unlike the
        /// library's ButtonArray.
        /// </summary>
        public event EventHandler Click;
        public event MouseEventHandler MouseDown, MouseMove;

        protected override void HookUpEvents(Button o)
        {
            o.Click += (s, e) => Click?.Invoke(s, e);
            o.MouseDown += (s, e) => MouseDown?.Invoke(s, e);
            o.MouseMove += (s, e) => MouseMove?.Invoke(s, e);
        }
    }

    public class CheckBoxArray : ControlArray<CheckBox>
    {
        public CheckBoxArray() { }
        public CheckBoxArray(IContainer Container) : base(Container) { }

        public event EventHandler CheckStateChanged;

        protected override void HookUpEvents(CheckBox o)
        {
            o.CheckStateChanged += (s, e) => CheckStateChanged?.Invoke(s, e);
        }
    }

    public class RadioButtonArray : ControlArray<RadioButton>
    {
        public RadioButtonArray() { }
        public RadioButtonArray(IContainer Container) : base(Container) { }

        public event EventHandler CheckedChanged;

        protected override void HookUpEvents(RadioButton o)
        {
            o.CheckedChanged += (s, e) => CheckedChanged?.Invoke(s, e);
        }
    }

    public class LabelArray : ControlArray<Label>
    {
        public LabelArray() { }
        public LabelArray(IContainer Container) : base(Container) { }

        public event EventHandler Click;

        protected override void HookUpEvents(Label o)
        {
            o.Click += (s, e) => Click?.Invoke(s, e);
        }
    }

    public class PanelArray : ControlArray<Panel>
    {
        public PanelArray() { }
        public PanelArray(IContainer Container) : base(Container) { }

        /// <summary>
        /// No event is forwarded here, where the library's PanelArray raises the panel's events,
        /// Click among them.
        /// </summary>
        protected override void HookUpEvents(Panel o) { }
    }

    public class ToolStripMenuItemArray : BaseControlArray<ToolStripMenuItem>
    {
        public ToolStripMenuItemArray() { }
        public ToolStripMenuItemArray(IContainer Container) : base(Container) { }

        /// <summary>
        /// Only Click is forwarded, unlike the library's array, which raises the menu item's other
        /// events too.
        /// </summary>
        public event EventHandler Click;

        protected override void HookUpEvents(ToolStripMenuItem o)
        {
            o.Click += (s, e) => Click?.Invoke(s, e);
        }
    }
}
