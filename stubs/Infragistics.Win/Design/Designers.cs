// Plain stand-in for part of the Infragistics.Win library, which can't be had: the design-time bases
// of the control pieces' designers and smart-tag action lists. An action list reads and writes its
// product's properties by name (through the component's property descriptors), and gives their
// category and description from the properties' attributes. Written from the callers' use.

using System;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;
using System.Windows.Forms.Design;

namespace Infragistics.Win
{
    public class UltraComponentDesigner : ComponentDesigner
    {
    }
}

namespace Infragistics.Win.Design
{
    public class UltraControlDesigner : ControlDesigner
    {
        // Where the control's text sits from its top, for the designer's baseline snap line; Default when unknown.
        protected virtual DefaultableInteger GetTextBaseLine()
        {
            return DefaultableInteger.Default;
        }
    }

    public abstract class UltraActionListBase<ProductType> : DesignerActionList where ProductType : System.ComponentModel.Component
    {
        private readonly ProductType product;

        protected UltraActionListBase(ProductType product) : base(product)
        {
            this.product = product;
        }

        public ProductType Product
        {
            get { return product; }
        }

        // Adds the list's items; the sorted list is built from them.
        protected virtual void CreateActionItems(DesignerActionItemCollection actionItems)
        {
        }

        public override DesignerActionItemCollection GetSortedActionItems()
        {
            DesignerActionItemCollection items = new DesignerActionItemCollection();
            CreateActionItems(items);
            return items;
        }

        private PropertyDescriptor GetProperty(string propertyName)
        {
            PropertyDescriptor property = TypeDescriptor.GetProperties(product)[propertyName];
            if (property == null)
                throw new ArgumentException("No property " + propertyName, "propertyName");
            return property;
        }

        protected T GetValueTypeValue<T>(string propertyName) where T : struct
        {
            return (T)GetProperty(propertyName).GetValue(product);
        }

        protected T GetReferenceTypeValue<T>(string propertyName) where T : class
        {
            return GetProperty(propertyName).GetValue(product) as T;
        }

        protected void SetValue(string propertyName, object value)
        {
            GetProperty(propertyName).SetValue(product, value);
        }

        protected string GetCategory(string propertyName)
        {
            PropertyDescriptor property = TypeDescriptor.GetProperties(product)[propertyName];
            return property != null ? property.Category : string.Empty;
        }

        protected string GetDescription(string propertyName)
        {
            PropertyDescriptor property = TypeDescriptor.GetProperties(product)[propertyName];
            return property != null ? property.Description : string.Empty;
        }

        // Opens the property's editor, as the property grid would; nothing when it has none.
        protected void ShowUITypeEditor(string propertyName)
        {
            PropertyDescriptor property = GetProperty(propertyName);
            UITypeEditor editor = property.GetEditor(typeof(UITypeEditor)) as UITypeEditor;
            if (editor == null)
                return;
            object value = editor.EditValue(null, product.Site, property.GetValue(product));
            if (!property.IsReadOnly)
                property.SetValue(product, value);
        }
    }
}
