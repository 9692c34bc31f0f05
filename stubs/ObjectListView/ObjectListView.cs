// Stand-in for ObjectListView (namespace BrightIdeasSoftware), an outside library that no registry
// serves: a ListView that shows a list of model objects, one row each. Each column names a property
// (or field) of the model in its AspectName and shows its value; the first column's ImageGetter
// picks the row's image; with CheckedAspectName the check boxes show and set a Boolean property of
// the model. Each row keeps its model in its Tag, so the objects follow the rows. Only the members
// that the Browser and the SubjectView use are here.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    // Returns the image of a row: an image key (String) or an index (Integer) in SmallImageList.
    public delegate object ImageGetterDelegate(object rowObject);

    public class OLVColumn : ColumnHeader
    {
        public OLVColumn()
        {
        }

        public OLVColumn(string title, string aspect)
        {
            Text = title;
            AspectName = aspect;
        }

        // The name of the model's property or field that this column shows.
        public string AspectName { get; set; }

        // The column takes the width that the other columns leave free.
        public bool FillsFreeSpace { get; set; }

        public ImageGetterDelegate ImageGetter { get; set; }

        internal string GetText(object model)
        {
            object value = ObjectListView.GetAspect(model, AspectName);
            return value == null ? "" : Convert.ToString(value);
        }
    }

    public class CellClickEventArgs : EventArgs
    {
        public CellClickEventArgs(int clickCount, object model, OLVColumn column)
        {
            ClickCount = clickCount;
            Model = model;
            Column = column;
        }

        public int ClickCount { get; }

        public object Model { get; }

        public OLVColumn Column { get; }
    }

    public class ObjectListView : ListView, ISupportInitialize
    {
        // Raised for each click on the list, with the row's model and the column under the mouse.
        public event EventHandler<CellClickEventArgs> CellClick;

        // Every column the list knows, shown or not; the shown ones are in Columns.
        public List<OLVColumn> AllColumns { get; } = new List<OLVColumn>();

        // The Boolean property of the model that the row's check box shows and sets.
        public string CheckedAspectName { get; set; }

        // Kept for the designers; the rows take their height from SmallImageList and the font.
        public int RowHeight { get; set; } = -1;

        public IList Objects => new ArrayList(Items.Cast<ListViewItem>().Select(i => i.Tag).ToArray());

        public IList SelectedObjects => new ArrayList(SelectedItems.Cast<ListViewItem>().Select(i => i.Tag).ToArray());

        public IList CheckedObjects => new ArrayList(CheckedItems.Cast<ListViewItem>().Select(i => i.Tag).ToArray());

        public void BeginInit()
        {
        }

        public void EndInit()
        {
            FitFreeSpaceColumns();
        }

        public int GetItemCount()
        {
            return Items.Count;
        }

        public void ClearObjects()
        {
            Items.Clear();
        }

        public void AddObject(object modelObject)
        {
            AddObjects(new[] { modelObject });
        }

        public void AddObjects(ICollection modelObjects)
        {
            BeginUpdate();
            foreach (object model in modelObjects)
            {
                var item = new ListViewItem { Tag = model };
                FillItem(item);
                Items.Add(item);
            }
            EndUpdate();
        }

        // Shows again the current values of the given models.
        public void RefreshObjects(IList modelObjects)
        {
            BeginUpdate();
            foreach (ListViewItem item in Items)
            {
                if (modelObjects.Contains(item.Tag)) FillItem(item);
            }
            EndUpdate();
        }

        private void FillItem(ListViewItem item)
        {
            object model = item.Tag;
            var columns = Columns.Cast<ColumnHeader>().ToList();
            item.Text = columns.Count == 0 ? Convert.ToString(model) : TextOf(columns[0], model);
            for (int i = 1; i < columns.Count; i++)
            {
                if (item.SubItems.Count <= i) item.SubItems.Add("");
                item.SubItems[i].Text = TextOf(columns[i], model);
            }
            var first = columns.FirstOrDefault() as OLVColumn;
            if (first?.ImageGetter != null)
            {
                object image = first.ImageGetter(model);
                if (image is string key) item.ImageKey = key;
                else if (image is int index) item.ImageIndex = index;
            }
            if (!string.IsNullOrEmpty(CheckedAspectName))
                item.Checked = Convert.ToBoolean(GetAspect(model, CheckedAspectName));
        }

        private static string TextOf(ColumnHeader column, object model)
        {
            return column is OLVColumn olv ? olv.GetText(model) : "";
        }

        internal static object GetAspect(object model, string aspectName)
        {
            if (model == null || string.IsNullOrEmpty(aspectName)) return null;
            var property = model.GetType().GetProperty(aspectName);
            if (property != null) return property.GetValue(model, null);
            var field = model.GetType().GetField(aspectName);
            return field?.GetValue(model);
        }

        protected override void OnItemChecked(ItemCheckedEventArgs e)
        {
            if (!string.IsNullOrEmpty(CheckedAspectName) && e.Item.Tag != null)
            {
                var property = e.Item.Tag.GetType().GetProperty(CheckedAspectName);
                if (property != null && property.CanWrite) property.SetValue(e.Item.Tag, e.Item.Checked, null);
            }
            base.OnItemChecked(e);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            RaiseCellClick(e, 1);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            RaiseCellClick(e, 2);
        }

        private void RaiseCellClick(MouseEventArgs e, int clickCount)
        {
            ListViewItem item = GetItemAt(e.X, e.Y);
            OLVColumn column = null;
            int x = 0;
            foreach (ColumnHeader c in Columns.Cast<ColumnHeader>().OrderBy(c => c.DisplayIndex))
            {
                if (e.X >= x && e.X < x + c.Width) column = c as OLVColumn;
                x += c.Width;
            }
            CellClick?.Invoke(this, new CellClickEventArgs(clickCount, item?.Tag, column));
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            FitFreeSpaceColumns();
        }

        private void FitFreeSpaceColumns()
        {
            var columns = Columns.Cast<ColumnHeader>().ToList();
            var fillers = columns.OfType<OLVColumn>().Where(c => c.FillsFreeSpace).ToList();
            if (fillers.Count == 0) return;
            int free = ClientSize.Width - columns.Except(fillers).Sum(c => c.Width);
            if (free <= 0) return;
            foreach (OLVColumn c in fillers) c.Width = free / fillers.Count;
        }
    }
}
