using System;
using System.Diagnostics.CodeAnalysis;
using System.Windows.Forms;
using System.ComponentModel;
using System.Runtime.Serialization;
using System.Security.Permissions;
using Infragistics.Shared;
using Infragistics.Shared.Serialization;


namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
{
    #region DateButton Class

    /// <summary>
    /// Class defines a date navigation button used to supply functionality typically
    /// defined with the drop-down area of a drop-down calendar.
    /// </summary>
    /// <remarks>
    /// <para class="body">The control supports several types of date buttons that can be added to <see cref="UltraCalendarCombo.DateButtons"/>. These 
    /// buttons are displayed in a seperate area in the drop-down calendar area. It should be noted 
    /// that <see cref="DateButton"/> only defines the behavior configuration and not the visual 
    /// configuration for a date navigation button. To support configuring the button's 
    /// visual appearance, change the appearance of the controls <see cref="DateButtonAppearance"/> 
    /// member.</para> 
    /// <seealso cref="UltraCalendarCombo.DateButtons"/>
    /// <seealso cref="DateButtonCollection"/>
    /// <seealso cref="UltraCalendarCombo.DropDownButtonDisplayStyle"/>
    /// </remarks>
    [Serializable]
    [TypeConverter(typeof(DateButton.DateButtonTypeConverter))]
    public class DateButton : KeyedSubObjectBase, ISerializable
    {
        #region Constants

        /// <summary>
        /// A null caption means "use the caption for the type", so the shown caption follows
        /// changes to Type until one is set explicitly.
        /// </summary>
        private static readonly string captionDefault = null;
        /// <summary>
        /// This is captured once, when the type loads, so the default date does not advance past
        /// midnight in a long-running process. ShouldSerializeDate then compares against this
        /// captured day.
        /// </summary>
        private static readonly DateTime dateDefault = DateTime.Today;
        private static readonly string toolTipDefault = string.Empty;
        private const DateButtonType typeDefault = DateButtonType.Today;
        private const DateButtonAction actionDefault = DateButtonAction.SelectDay;
        private const bool visibleDefault = true;

        #endregion // Constants

        #region Member Variables

        private DateButtonType type;
        private DateButtonAction action;
        private UltraMonthViewMultiBase monthViewControl;
        private string caption = captionDefault;
        private DateTime date = dateDefault;
        private string toolTip = toolTipDefault;
        /// <summary>
        /// This starts true, matching visibleDefault, so ShouldSerializeVisible only writes hidden
        /// buttons.
        /// </summary>
        private bool visible = true;

        #endregion // Member Variables

        #region Constructors

        /// <summary>
        /// Creates a new DateButton instance.
        /// </summary>
        public DateButton()
        {
        }
        /// <summary>
        /// Creates a new DateButton instance.
        /// </summary>
        internal DateButton( string key, UltraMonthViewMultiBase owningControl, DateButtonType type) 
            : base( key )
        {
            this.InitControlProps(owningControl, type, captionDefault);
        }

        /// <summary>
        /// Creates a new DateButton instance.
        /// </summary>
        internal DateButton( string key, UltraMonthViewMultiBase owningControl, DateButtonType type, string caption ) 
            : base( key )
        {
            this.InitControlProps(owningControl, type, caption);
        }

        /// <summary>
        /// Creates a new DateButton instance.
        /// </summary>
        internal DateButton(UltraMonthViewMultiBase owningControl, DateButtonType type)
        {
            this.InitControlProps(owningControl, type, captionDefault);
        }

        /// <summary>
        /// Creates a new DateButton instance.
        /// </summary>
        internal DateButton(UltraMonthViewMultiBase owningControl, DateButtonType type, string caption)
        {
            this.InitControlProps(owningControl, type, caption);
        }

        /// <summary>
        /// Called when a <see cref="DateButton"/> is being deserialized.
        /// </summary>
        /// <param name="info">Stores the data necessary to serialize/deserialize this object.</param>
        /// <param name="context">Describes the context information of a deserialized stream.</param>
        protected DateButton(SerializationInfo info, StreamingContext context)
        {
            SerializationEntry entry;

			SerializationInfoEnumerator e = info.GetEnumerator();
			while (e.MoveNext())
			{
				entry = e.Current;

                switch (entry.Name)
                {
                    case serializeCaption: this.caption = (string)Utils.DeserializeProperty(entry, typeof(string), this.caption); break;
                    case serializeType: this.type = (DateButtonType)Utils.DeserializeProperty(entry, typeof(DateButtonType), this.type); break;
                    // Action is written as an int, so DeserializeProperty converts it back to the
                    // enum type.
                    case serializeAction: this.action = (DateButtonAction)Utils.DeserializeProperty(entry, typeof(DateButtonAction), this.action); break;
                    case serializeDate: this.date = (DateTime)Utils.DeserializeProperty(entry, typeof(DateTime), this.date); break;
                    case serializeToolTip: this.toolTip = (string)Utils.DeserializeProperty(entry, typeof(string), this.toolTip); break;
                    case serializeTag: this.DeserializeTag(entry); break;
                    case serializeVisible: this.visible = (bool)Utils.DeserializeProperty(entry, typeof(bool), this.Visible); break;
                    // "Key" is not in the key constants, but it must match the literal used in
                    // GetObjectData.
                    case "Key": this.Key = (string)Utils.DeserializeProperty(entry, typeof(string), this.Key); break;
                }
            }
        }
        #endregion // Constructors

        #region Serialization Protocol
        /// <summary>
        /// Returns the serialization protocol for the <see cref="DateButton"/> .
        /// </summary>
        /// <param name="info">Stores the data necessary to serialize/deserialize this object.</param>
        /// <param name="context">Describes the context information of a serialized stream.</param>
        [SecurityPermission(SecurityAction.Demand, Flags = SecurityPermissionFlag.SerializationFormatter)]
        void ISerializable.GetObjectData(SerializationInfo info, StreamingContext context)
        {
            // Only values that differ from their defaults are written; each missing entry is
            // restored by the field initializer or default on read.
            if (this.ShouldSerializeAction()) 
                Utils.SerializeProperty(info, serializeAction, (int)this.action);

            if (this.ShouldSerializeType()) 
                Utils.SerializeProperty(info, serializeType, this.type);

            if (this.ShouldSerializeCaption()) 
                Utils.SerializeProperty(info, serializeCaption, this.caption);

            if (this.ShouldSerializeDate()) 
                Utils.SerializeProperty(info, serializeDate, this.date);

            this.SerializeTag(info);
            
            if (this.ShouldSerializeToolTip()) 
                Utils.SerializeProperty(info, serializeToolTip, this.toolTip);

            if (this.ShouldSerializeVisible()) 
                Utils.SerializeProperty(info, serializeVisible, this.Visible);

            if (this.ShouldSerializeKey())
                Utils.SerializeProperty( info, "Key", this.Key );

            // Derived classes append their data last, through the virtual overload.
            this.GetObjectData(info, context);
        }

        /// <summary>
        /// Allows derived classes to add data to the serialization stream.
        /// </summary>
        /// <param name="info">Stores the data necessary to serialize/deserialize this object.</param>
        /// <param name="context">Describes the context information of a serialized stream.</param>
        protected virtual void GetObjectData(SerializationInfo info, StreamingContext context)
        {
        }

        #region Serialization Keys

        private const string serializeCaption = "Caption";
        private const string serializeAction = "Action";
        private const string serializeType = "Type";
        private const string serializeDate = "Date";
        private const string serializeToolTip = "ToolTip";
        private const string serializeTag = "Tag";
        private const string serializeVisible = "Visible";


        #endregion Serialization Keys

        #endregion Serialization Protocol

        #region Private Methods

        // initializes properties of this class after the constructor has finished executing
        //
        private void InitControlProps(UltraMonthViewMultiBase owningControl, DateButtonType type, string caption)
        {
            // Every internal constructor requires an owner; the public parameterless one leaves it
            // unset until InitOwningControl is called.
            if (owningControl == null)
                throw new ArgumentNullException();

            this.monthViewControl = owningControl;
            this.type = type;
            this.caption = caption;
        }

        // returns the caption used when no caption has been set for the given type
        //
        private string DefaultCaption(DateButtonType type)
        {
            // An unrecognised type falls back to the Today caption.
            switch (type)
            {
                case DateButtonType.ActiveDay:
                    return SR.GetString("LDR_DateButton_DefCaption_Active");
                case DateButtonType.Custom:
                    return SR.GetString("LDR_DateButton_DefCaption_Custom");
                case DateButtonType.MaxDate:
                    return SR.GetString("LDR_DateButton_DefCaption_Max");
                case DateButtonType.MinDate:
                    return SR.GetString("LDR_DateButton_DefCaption_Min");
                case DateButtonType.NullDate:
                    return SR.GetString("LDR_DateButton_DefCaption_None");
                case DateButtonType.Today:
                default:
                    return SR.GetString("LDR_DateButton_DefCaption_Today");
            }
        }
        #endregion // Private Methods

        #region Internal Methods

        /// <summary>
        /// Attaches an owner to a button made by the parameterless constructor or by
        /// deserialization, since neither sets one.
        /// </summary>
        internal void InitOwningControl(UltraMonthViewMultiBase owningControl)
        {
            this.monthViewControl = owningControl;
        }

        #endregion // Internal Methods

        #region ShouldSerialize / Reset

        /// <summary>
        /// Returns true if the object needs to be serialized.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Never)]
        public bool ShouldSerialize()
        {
            // Always true, so the button itself is always written even when every property is at
            // its default.
            return true;
        }

        /// <summary>
        /// Resets all properties to their default values.
        /// </summary>
        public void Reset()
        {
            this.ResetAction();
            this.ResetCaption();
            this.ResetDate();
            this.ResetTag();
            this.ResetToolTip();
            this.ResetVisible();
            // Type is reset after Caption, so the default caption then follows the Today type.
            this.ResetType();
            this.ResetKey();
        }

        #endregion // ShouldSerialize / Reset

        #region Type

        /// <summary>
        /// Gets/sets the type of the date button.
        /// </summary>
        [LocalizedDescription("LD_DateButton_P_Type")]
        [LocalizedCategory("LC_Behavior")]
        public DateButtonType Type
        {
            get { return this.type; }
            set
            {
                if (value != this.type)
                {
                    // Validation only runs when the value changes, so an undefined value equal to
                    // the current one passes silently.
                    if (!Enum.IsDefined(typeof(DateButtonType), value))
                        throw new ArgumentException();

                    this.type = value;
                    this.NotifyPropChange(PropertyIds.DateButtonType);
                }
            }
        }

        /// <summary>
        /// Returns true if the <see cref="Type"/> property is not set to its default value.
        /// </summary>
        protected bool ShouldSerializeType()
        {
            return !(this.type == typeDefault);
        }

        /// <summary>
        /// Resets the <see cref="Type"/> property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetType()
        {
            this.Type = typeDefault;
        }

        #endregion // Type

        #region Action

        /// <summary>
        /// Gets/sets the action performed when the date button is clicked.
        /// </summary>
        [LocalizedDescription("LD_DateButton_P_Action")]
        [LocalizedCategory("LC_Behavior")]
        public DateButtonAction Action
        {
            get { return this.action; }
            set
            {
                if (value != this.action)
                {
                    if (!Enum.IsDefined(typeof(DateButtonAction), value))
                        throw new ArgumentException();

                    this.action = value;
                    this.NotifyPropChange(PropertyIds.DateButtonAction);
                }
            }
        }

        /// <summary>
        /// Returns true if the <see cref="Action"/> property is not set to its default value.
        /// </summary>
        protected bool ShouldSerializeAction()
        {
            return !(this.action == actionDefault);
        }

        /// <summary>
        /// Resets the <see cref="Action"/> property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetAction()
        {
            this.Action = actionDefault;
        }

        #endregion // Action

        #region Caption

        /// <summary>
        /// Gets/sets the caption displayed in the date button.
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [Localizable(true)]
        [LocalizedDescription("LD_DateButton_P_Caption")]
        public string Caption
        {
            get
            {
                // Reference comparison with null: an unset caption is resolved from the current
                // Type on every read.
                if (this.caption == captionDefault)
                    return this.DefaultCaption(this.Type);

                return this.caption;
            }
            set
            {
                if (this.caption != value)
                {
                    this.caption = value;
                    this.NotifyPropChange(PropertyIds.DateButtonCaption);
                }
            }
        }

        /// <summary>
        /// Returns true if the <see cref="Caption"/> property is not set to its default value.
        /// </summary>
        protected bool ShouldSerializeCaption()
        {
            // A caption that equals the type's default text is not written either, so on reload it
            // becomes unset and follows future type changes.
            return this.caption != captionDefault && this.caption != this.DefaultCaption(this.Type);
        }

        /// <summary>
        /// Resets the <see cref="Caption"/> property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetCaption()
        {
            this.Caption = captionDefault;
        }

        #endregion // Caption

        #region Date

        /// <summary>
        /// Gets/sets the date associated with the date button.
        /// </summary>
        [LocalizedDescription("LD_DateButton_P_Date")]
        [LocalizedCategory("LC_Data")]
        public DateTime Date
        {
            get { return this.date; }
            set
            {
                if (this.date != value)
                {
                    this.date = value;
                    this.NotifyPropChange(PropertyIds.Date);
                }
            }
        }

        /// <summary>
        /// Returns true if the <see cref="Date"/> property is not set to its default value.
        /// </summary>
        protected bool ShouldSerializeDate()
        {
            return this.date != dateDefault;
        }

        /// <summary>
        /// Resets the <see cref="Date"/> property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetDate()
        {
            this.Date = dateDefault;
        }

        #endregion // Date

        #region ToolTip

        /// <summary>
        /// Gets/sets the tooltip displayed for the date button.
        /// </summary>
        [LocalizedCategory("LC_Appearance")]
        [LocalizedDescription("LD_DateButton_P_ToolTip")]
        public string ToolTip
        {
            get { return this.toolTip; }
            set
            {
                if (this.toolTip != value)
                {
                    this.toolTip = value;
                    this.NotifyPropChange(PropertyIds.ToolTip);
                }
            }
        }

        /// <summary>
        /// Returns true if the <see cref="ToolTip"/> property is not set to its default value.
        /// </summary>
        protected bool ShouldSerializeToolTip()
        {
            return this.toolTip != toolTipDefault;
        }

        /// <summary>
        /// Resets the <see cref="ToolTip"/> property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetToolTip()
        {
            this.ToolTip = toolTipDefault;
        }

        #endregion // ToolTip

        #region Visible

        /// <summary>
        /// Gets/sets whether the date button is displayed.
        /// </summary>
        [LocalizedDescription("LD_DateButton_P_Visible")]
        [LocalizedCategory("LC_Appearance")]
        public bool Visible
        {
            get { return this.visible; }
            set
            {
                if (value == this.visible)
                    return;

                this.visible = value;
                this.NotifyPropChange(PropertyIds.Visible);
            }
        }

        /// <summary>
        /// Returns true if the <see cref="Visible"/> property is not set to its default value.
        /// </summary>
        protected bool ShouldSerializeVisible()
        {
            // The default is true, so only a hidden button needs to be saved.
            return !this.visible;
        }

        /// <summary>
        /// Resets the <see cref="Visible"/> property to its default value.
        /// </summary>
        [EditorBrowsable(EditorBrowsableState.Advanced)]
        public void ResetVisible()
        {
            this.Visible = visibleDefault;
        }

        #endregion // Visible

        #region UIElement / Owner

        /// <summary>
        /// Returns the UIElement that represents the date button.
        /// </summary>
        public DateButtonUIElement UIElement
        {
            get
            {
                // This needs an owner and a built element tree; it returns null when no element is
                // shown for this button, for example when it is hidden.
                return this.monthViewControl.CalendarControlUIElement().GetDescendant(typeof(DateButtonUIElement), this) as DateButtonUIElement;
            }
        }

        internal AccessibleObject AccessibilityObject
        {
            // This throws when UIElement is null, for example for a hidden button.
            get { return this.UIElement.AccessibilityInstance; }
        }

        /// <summary>
        /// Returns the control that owns the date button.
        /// </summary>
        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public UltraMonthViewMultiBase OwningControl
        {
            get { return this.monthViewControl; }
        }

        #endregion // UIElement / Owner

        #region Clone / ToString

        /// <summary>
        /// Returns a shallow copy of the date button.
        /// </summary>
        public DateButton Clone()
        {
            // The shallow copy shares the owning control reference with the original.
            return (DateButton)this.MemberwiseClone();
        }

        /// <summary>
        /// Returns a string representation of the date button.
        /// </summary>
        public override string ToString()
        {
            return string.Format("DateButton Type={0}, Action={1}", this.Type, this.Action);
        }

        #endregion // Clone / ToString

        #region DateButtonTypeConverter

        /// <summary>
        /// Converts a <see cref="DateButton"/> to a serialized string.
        /// </summary>
        public sealed class DateButtonTypeConverter : TypeConverter
        {
            /// <summary>
            /// Returns if we can support conversion to the specified type
            /// </summary>
            public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
            {
                if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor))
                    return true;

                return base.CanConvertTo(context, destinationType);
            }

            /// <summary>
            /// Converts to a string.
            /// </summary>
            public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
            {
                if (destinationType == null)
                    throw new ArgumentNullException(SR.GetString("LE_ArgumentNullException_28"));

                if (destinationType == typeof(System.ComponentModel.Design.Serialization.InstanceDescriptor) &&
                    value is DateButton)
                {
                    // The designer recreates a button through its public parameterless
                    // constructor. Passing false means the descriptor is incomplete, so property
                    // values are serialized separately.
                    System.Reflection.ConstructorInfo ci = value.GetType().GetConstructor(new Type[0]);

                    if (ci != null)
                    {
                        return new System.ComponentModel.Design.Serialization.InstanceDescriptor(ci, new object[0], false);
                    }
                }

                return base.ConvertTo(context, culture, value, destinationType);
            }
        }

        #endregion //DateButtonTypeConverter
    }

    #endregion //DateButton Class
}
