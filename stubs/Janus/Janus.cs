// Stand-in for the Janus WinForms controls (not served by any registry): each class is built on
// the WinForms control it resembles and holds only the members that the program calls.
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Janus.Windows.UI
{
    public enum VisualStyle { Office2007 }
}

namespace Janus.Windows.UI.Dock
{
    public enum PanelVisualStyle { Office2003 }
}

namespace Janus.Windows.EditControls
{
    using Janus.Windows.UI;

    public enum ComboStyle { Combo, DropDownList }

    public class UIComboBoxItem
    {
        public UIComboBoxItem(string text, object value) { Text = text; Value = value; }
        public string Text { get; }
        public object Value { get; }
        public override string ToString() => Text;
    }

    public class UIComboBoxItemCollection
    {
        private readonly ComboBox combo;
        internal UIComboBoxItemCollection(ComboBox combo) { this.combo = combo; }
        public void Clear() => combo.Items.Clear();
        public void Add(string text, object value) => combo.Items.Add(new UIComboBoxItem(text, value));
    }

    public class UIComboBox : ComboBox
    {
        public UIComboBox() { Items = new UIComboBoxItemCollection(this); }
        public new UIComboBoxItemCollection Items { get; }
        public VisualStyle VisualStyle { get; set; }

        public ComboStyle ComboStyle
        {
            get => DropDownStyle == ComboBoxStyle.DropDownList ? ComboStyle.DropDownList : ComboStyle.Combo;
            set => DropDownStyle = value == ComboStyle.DropDownList ? ComboBoxStyle.DropDownList : ComboBoxStyle.DropDown;
        }

        // The item added with this value becomes the selected one.
        public new object SelectedValue
        {
            get => (SelectedItem as UIComboBoxItem)?.Value;
            set => SelectedItem = base.Items.Cast<UIComboBoxItem>().FirstOrDefault(i => Equals(i.Value, value));
        }
    }

    public class UIButton : Button
    {
        public VisualStyle VisualStyle { get; set; }
    }

    public class UIRadioButton : RadioButton
    {
        public VisualStyle VisualStyle { get; set; }
    }

    public class UIGroupBox : GroupBox, ISupportInitialize
    {
        public Janus.Windows.UI.Dock.PanelVisualStyle VisualStyle { get; set; }
        void ISupportInitialize.BeginInit() => SuspendLayout();
        void ISupportInitialize.EndInit() => ResumeLayout();
    }
}

namespace Janus.Windows.UI.StatusBar
{
    public enum StatusBarPanelType { TextPanel, ProgressBar }

    public class UIStatusBarPanel
    {
        private readonly ToolStripStatusLabel etichetta = new ToolStripStatusLabel();
        private readonly ToolStripProgressBar barra = new ToolStripProgressBar();
        public string Key { get; set; }
        public StatusBarPanelType PanelType { get; set; }
        internal ToolStripItem Item => PanelType == StatusBarPanelType.ProgressBar ? (ToolStripItem)barra : etichetta;
        public string Text { get => etichetta.Text; set => etichetta.Text = value; }

        // Mono leaves the hosted progress bar shown and the strip's layout stale: both are mended here.
        public bool Visible
        {
            get => Item.Available;
            set
            {
                Item.Available = value;
                barra.ProgressBar.Visible = value;
                Item.Owner?.PerformLayout();
            }
        }

        public int ProgressBarMaxValue { get => barra.Maximum; set => barra.Maximum = value; }
        public int ProgressBarValue { get => barra.Value; set => barra.Value = value; }
    }

    public class UIStatusBarPanelCollection : KeyedCollection<string, UIStatusBarPanel>
    {
        private readonly StatusStrip barra;
        internal UIStatusBarPanelCollection(StatusStrip barra) { this.barra = barra; }
        protected override string GetKeyForItem(UIStatusBarPanel item) => item.Key;

        protected override void InsertItem(int index, UIStatusBarPanel item)
        {
            base.InsertItem(index, item);
            barra.Items.Insert(index, item.Item);
        }

        public void AddRange(UIStatusBarPanel[] panels) => Array.ForEach(panels, Add);
    }

    public class UIStatusBar : StatusStrip
    {
        public UIStatusBar() { Panels = new UIStatusBarPanelCollection(this); }
        public UIStatusBarPanelCollection Panels { get; }
    }
}

namespace Janus.Windows.GridEX
{
    public enum FilterMode { None, Automatic }
    public enum FilterRowButtonStyle { NoFilter, ConditionOperatorDropDown }

    public class GridEXRow
    {
        internal GridEXRow(DataGridViewRow row) { Cells = row.Cells; }
        public DataGridViewCellCollection Cells { get; }
    }

    public class GridEX : DataGridView
    {
        public GridEX()
        {
            AllowUserToAddRows = false;
            ReadOnly = true;
        }

        /// <summary>
        /// In this stub both properties only store their value, so no filter row appears; in Janus
        /// GridEX, FilterMode.Automatic shows a filter row.
        /// </summary>
        public FilterMode FilterMode { get; set; }
        public FilterRowButtonStyle FilterRowButtonStyle { get; set; }
        // The rows shown, after any filter of the bound view.
        public int RecordCount => Rows.Count;
        public GridEXRow GetRow(int position) => new GridEXRow(Rows[position]);
    }
}
