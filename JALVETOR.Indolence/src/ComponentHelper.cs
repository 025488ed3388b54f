/*
 * Binds a Windows Forms component to one property of another object by reflection and keeps the
 * two in step. ReadProperty copies the property into the component through Value, and the change,
 * click and validating handlers call WriteProperty to copy Value back. Value, Enabled and Checked
 * branch on the concrete control type. Any other type is read and written through the property
 * name registered for its full type name, in a table shared by all helpers. Enabled and checked
 * state also spread to LinkedComponents, which take the same state, and to ChildComponents, whose
 * Enabled follows the owner.
 */
using System;
using System.Collections;
using System.Windows.Forms; 
using System.ComponentModel;
using System.Reflection;

namespace JALVETOR.Indolence
{
    public class ComponentHelper
    {
        #region Constructor and Static Helpers

        /// <summary>
        /// Shared by every helper: maps a component's full type name to the name of the property
        /// that holds its value. Entries are only ever added.
        /// </summary>
        private static Hashtable pUserComponentsKnown = new Hashtable();

        /// <summary>
        /// CreateHandlers must run before AddHandlers, which subscribes the stored delegates.
        /// PropertyObject and PropertyName are still null here, so ReadProperty returns at once.
        /// The first value loads when the second of those two properties is set.
        /// </summary>
        internal ComponentHelper( Component comp )
        {
            Component = comp;
            
            ReadProperty();
            CreateHandlers();
            AddHandlers();
        }

        /// <summary>
        /// A subclass of a built-in type passes the is checks, but a user type is matched by its
        /// exact runtime type name, so a subclass of a registered type must be registered itself.
        /// </summary>
        internal static bool IsKnown( Component comp )
        {
            if( comp is MenuItem )
                return true;
            if( comp is CheckBox )
                return true;
            if( comp is TextBox )
                return true;
            if( comp is NumericUpDown )
                return true;
            if( comp is RadioButton )
                return true;
            if( comp is ComboBox )
                return true;

            string fullName = comp.GetType().FullName;
            return pUserComponentsKnown.ContainsKey(fullName);
        }

        /// <summary>
        /// Registers the specified user object so that it can be 
        /// used by ComponentHelper. The property specified indicates
        /// which property value will be represented.
        /// </summary>
        public static void RegisterUserComponent( string fullName, string valueProperty )
        {
            // The first registration for a type name wins; a later call with another property name
            // is ignored.
            if( !pUserComponentsKnown.ContainsKey(fullName) )
                pUserComponentsKnown.Add(fullName, valueProperty);
        }
 
        /// <summary>
        /// Reads the registered property by reflection on the component's own type. Throws
        /// ApplicationException if the type was never registered or the property has no getter.
        /// </summary>
        private static object GetUserComponentValue( Component comp )
        {
            string fullName = comp.GetType().FullName;

            if( !pUserComponentsKnown.ContainsKey(fullName) )
                throw new ApplicationException("User component type "+comp.GetType().FullName+
                    " has not been registered with ComponentHelper.RegisterUserComponent().");

            string propName = (string)(pUserComponentsKnown[fullName]);

            PropertyInfo pi = comp.GetType().GetProperty(propName);
            if( !pi.CanRead )
                throw new ApplicationException("User component property is not readable.");

            object val = pi.GetValue(comp, null);

            return val;
        }

        /// <summary>
        /// Passes value to the setter without conversion, so it must already fit the property's
        /// type.
        /// </summary>
        private static void SetUserComponentValue( Component comp, object value )
        {
            string fullName = comp.GetType().FullName;

            if( !pUserComponentsKnown.ContainsKey(fullName) )
                throw new ApplicationException("User component type "+comp.GetType().FullName+
                    " has not been registered with ComponentHelper.RegisterUserComponent().");

            string propName = (string)(pUserComponentsKnown[fullName]);

            PropertyInfo pi = comp.GetType().GetProperty(propName);
            if( !pi.CanWrite )
                throw new ApplicationException("User component property is not writeable.");

            pi.SetValue(comp, value, null);
        }

        #endregion

        #region Public properties

        public Component Component
        {
            get { return pComponent; }
            set { pComponent = value; }
        }

        /// <summary>
        /// Setting either this or PropertyName re-reads the bound value into the component; nothing
        /// is read until both are non-null.
        /// </summary>
        public object PropertyObject
        {
            get { return pPropertyObject; }
            set { pPropertyObject = value; ReadProperty(); }
        }

        public string PropertyName
        {
            get { return pPropertyName; }
            set { pPropertyName = value; ReadProperty(); }
        }

        public ArrayList LinkedComponents
        {
            get { return pLinkedComponents; }
        }

        /// <summary>
        /// Dependents whose Enabled follows this helper's Enabled, and also its Checked when that
        /// changes.
        /// </summary>
        public ArrayList ChildComponents
        {
            get { return pChildComponents; }
        }
  
        /// <summary>
        /// Gets the focus, with its text selected, when this helper becomes checked.
        /// </summary>
        public Control FocusControl
        {
            get { return pFocusControl; }
            set { pFocusControl = value; }
        }

        public bool IsControl 
        {
            get { return Component is Control; }
        }
        

        public bool IsMenu
        {
            get { return Component is MenuItem; }
        }
        
        public bool IsToggleable
        {
            get { return IsMenu || (Component is CheckBox) || 
                    ((Component is ToolBarButton) && ((Component as ToolBarButton).Style==ToolBarButtonStyle.ToggleButton)); }
        }

        /// <summary>
        /// MenuItem and CheckBox give a bool, TextBox its text, NumericUpDown a decimal and
        /// RadioButton its Tag. A ComboBox gives its text in DropDown style or its selected index
        /// in DropDownList style, which is -1 when nothing is selected. Any other type goes through
        /// the registered user property.
        /// </summary>
        public object Value
        {
            get 
            {
                if( Component is MenuItem )
                    return (Component as MenuItem).Checked;
                if( Component is CheckBox )
                    return (Component as CheckBox).Checked;
                if( Component is TextBox )
                    return (Component as TextBox).Text;
                if( Component is NumericUpDown )
                    return (Component as NumericUpDown).Value;
                if( Component is RadioButton )
                    return (Component as RadioButton).Tag;
                if( Component is ComboBox )
                {
                    ComboBox cb = Component as ComboBox;
                    if( cb.DropDownStyle == ComboBoxStyle.DropDown )
                    {
                        return cb.Text;
                    } 
                    else if( cb.DropDownStyle == ComboBoxStyle.DropDownList )
                    {
                        return cb.SelectedIndex;
                    }
                    else
                        throw new ApplicationException("Unsupported ComboBox style.");
                }

                return GetUserComponentValue(Component);
            }

            // The value must fit what the getter gives for that type: bool for menus and check
            // boxes, a boxed int for radio buttons and DropDownList combos, or the casts throw.
            // TextBox and DropDown combos take the value's string form, null becoming empty.
            // NumericUpDown parses that string, so int 5 becomes 5m.
            set 
            {
                if( Component is MenuItem )
                    (Component as MenuItem).Checked = (bool)value;
                else if( Component is CheckBox )
                    (Component as CheckBox).Checked = (bool)value;
                else if( Component is TextBox )
                    (Component as TextBox).Text = ""+value;
                else if( Component is NumericUpDown )
                    (Component as NumericUpDown).Value = decimal.Parse(""+value);
                else if( Component is RadioButton )
                {
                    // We assume that the property value is an int and that we have 
                    // a Tag property on the RadioButton that contains the same value.

                    int val = (int)value;

                    // Radio buttons bound to one property each compare the value with their own
                    // Tag. With Tags "1", "2", "3" and value 2, only the second ends up checked
                    // and the others are cleared.
                    if( (Component as RadioButton).Tag == null )
                        throw new ApplicationException("RadioButton "+
                            (Component as RadioButton).Name+" must have a numeric Tag "+
                            "to use with GuiHelper.");

                    // The Tag may be any object whose string form is an integer, such as "2" or 2;
                    // anything else makes int.Parse throw FormatException.
                    int val2 = int.Parse((Component as RadioButton).Tag.ToString());

                    (Component as RadioButton).Checked = (val==val2);
                }
                else if( Component is ComboBox )
                {
                    ComboBox cb = Component as ComboBox;
                    if( cb.DropDownStyle == ComboBoxStyle.DropDown )
                    {
                        cb.Text = ""+value;
                    } 
                    else if( cb.DropDownStyle == ComboBoxStyle.DropDownList )
                    {
                        cb.SelectedIndex = (int)value;
                    }
                    else
                        throw new ApplicationException("Unsupported ComboBox style.");
                }
                else
                    SetUserComponentValue(Component, value);
            }
        }

        /// <summary>
        /// Only menu items and controls carry an enabled state; any other component reads as false
        /// and ignores writes.
        /// </summary>
        public bool Enabled
        {
            get 
            {
                if( Component is MenuItem )
                    return (Component as MenuItem).Enabled;
                else if( Component is Control )
                    return (Component as Control).Enabled;
                else
                    return false;
            }

            set
            {
                if( Component is MenuItem )
                    (Component as MenuItem).Enabled = value;
                else if( Component is Control )
                    (Component as Control).Enabled = value;
            }
        }

        /// <summary>
        /// Check boxes, radio buttons and menu items are the only checkable types here; others read
        /// as false and ignore writes.
        /// </summary>
        public bool Checked
        {
            get 
            {
                if( Component is CheckBox )
                    return (Component as CheckBox).Checked;
                else if( Component is RadioButton )
                    return (Component as RadioButton).Checked;
                else if( Component is MenuItem )
                    return (Component as MenuItem).Checked;
                else return false;
            }

            set
            {
                if( Component is CheckBox )
                    (Component as CheckBox).Checked = value;
                else if( Component is RadioButton )
                    (Component as RadioButton).Checked = value;
                else if( Component is MenuItem )
                    (Component as MenuItem).Checked = value;
            }
        }
        #endregion

        #region Control Events

        /// <summary>
        /// Built once and kept in fields, so AddHandlers and RemoveHandlers subscribe and
        /// unsubscribe the same delegates.
        /// </summary>
        private void CreateHandlers()
        {
            pHandleEnabledChanged = new EventHandler(HandleEnabledChanged);
            pHandleCheckedChanged = new EventHandler(HandleCheckedChanged);
            pHandleChanged        = new EventHandler(HandleChanged);
            pHandleValidating     = new CancelEventHandler(HandleValidating);
        }

        /// <summary>
        /// Each call adds further subscriptions, so calls must alternate with RemoveHandlers or the
        /// handlers fire twice. For combos the event chosen depends on DropDownStyle at call time,
        /// so the style must be unchanged when RemoveHandlers runs.
        /// </summary>
        public void AddHandlers()
        {
            // A MenuItem has no CheckedChanged event, so its Click stands in and
            // HandleCheckedChanged flips the check itself.
            if( IsMenu )
            {
                (Component as MenuItem).Click += pHandleCheckedChanged;
            }
            else if( IsControl )
            {
                (Component as Control).EnabledChanged += pHandleEnabledChanged;

                if( IsToggleable )
                {
                    if( Component is CheckBox )
                        (Component as CheckBox).CheckedChanged += pHandleCheckedChanged;
                }
                else
                {
                    // A NumericUpDown writes back on ValueChanged and again on Validating, when
                    // focus leaves the box.
                    if( Component is TextBox )
                        (Component as TextBox).TextChanged += pHandleChanged;
                    else if( Component is RadioButton )
                        (Component as RadioButton).Click += pHandleChanged;
                    else if( Component is NumericUpDown )
                    { 
                        (Component as NumericUpDown).Validating += pHandleValidating;
                        (Component as NumericUpDown).ValueChanged += pHandleChanged;
                    }
                    else if( Component is ComboBox )
                    {  
                        ComboBox cb = Component as ComboBox;
                        if( cb.DropDownStyle == ComboBoxStyle.DropDown )
                        {
                            cb.TextChanged += pHandleChanged;
                        } 
                        else if( cb.DropDownStyle == ComboBoxStyle.DropDownList )
                        {
                            cb.SelectedIndexChanged += pHandleChanged;
                        }
                        else
                            throw new ApplicationException("Unsupported ComboBox style.");
                    }
                }
            }
        }
    
        /// <summary>
        /// Must mirror AddHandlers branch for branch, or an event left subscribed fires while
        /// UpdateEnabledState or UpdateCheckedState is changing the component.
        /// </summary>
        public void RemoveHandlers()
        {
            if( IsMenu )
            {
                (Component as MenuItem).Click -= pHandleCheckedChanged;
            }
            else if( IsControl )
            {
                (Component as Control).EnabledChanged -= pHandleEnabledChanged;

                if( IsToggleable )
                {
                    if( Component is CheckBox )
                        (Component as CheckBox).CheckedChanged -= pHandleCheckedChanged;
                }
                else
                {
                    if( Component is TextBox )
                        (Component as TextBox).TextChanged -= pHandleChanged;
                    else if( Component is RadioButton )
                        (Component as RadioButton).Click -= pHandleChanged;
                    else if( Component is NumericUpDown )
                    { 
                        (Component as NumericUpDown).Validating -= pHandleValidating;
                        (Component as NumericUpDown).ValueChanged -= pHandleChanged;
                    }
                    else if( Component is ComboBox )
                    {
                        ComboBox cb = Component as ComboBox;
                        if( cb.DropDownStyle == ComboBoxStyle.DropDown )
                        {
                            cb.TextChanged -= pHandleChanged;
                        } 
                        else if( cb.DropDownStyle == ComboBoxStyle.DropDownList )
                        {
                            cb.SelectedIndexChanged -= pHandleChanged;
                        }
                        else
                            throw new ApplicationException("Unsupported ComboBox style.");
                    }
                }
            }
        }

        private void HandleEnabledChanged( object sender, EventArgs e )
        {
            UpdateEnabledState();
        }

        /// <summary>
        /// Reached from both MenuItem.Click and CheckBox.CheckedChanged. A clicked MenuItem does not
        /// check itself, so it is turned over first. Dependents are updated next, then the property
        /// is written, then focus moves.
        /// </summary>
        private void HandleCheckedChanged( object sender, EventArgs e )
        {
            if( IsMenu )
                Checked = !Checked;
            UpdateCheckedState();
            WriteProperty();

            // Set the focus to our focus-control if we have one...
            
            if( (Checked) && (FocusControl != null) )
            {
                FocusControl.Focus();

                if( FocusControl is TextBox )
                    (FocusControl as TextBox).SelectAll();
                else if( FocusControl is NumericUpDown )
                    (FocusControl as NumericUpDown).Select(0,999);
            }
        }
    
        private void HandleRadioChanged( object sender, EventArgs e )
        {
            WriteProperty();
        }

        private void HandleChanged( object sender, EventArgs e )
        {
            WriteProperty();    
        }

        private void HandleValidating( object sender, CancelEventArgs e )
        {
            WriteProperty();
        }

        #endregion

        #region Private worker functions

        /// <summary>
        /// Each dependent is detached while it is changed so its own EnabledChanged does not
        /// re-enter. A linked helper already in the same state is skipped, which ends the recursion
        /// through the two-way links that Link makes.
        /// </summary>
        private void UpdateEnabledState()
        {
            foreach( ComponentHelper ci in LinkedComponents )
            {
                if( ci.Enabled == Enabled ) continue;
                ci.RemoveHandlers();
                ci.Enabled = Enabled;
                ci.UpdateEnabledState();
                ci.AddHandlers();
            }

            // Children are not tested for an equal state first. Each child is detached, updated
            // and reattached on every pass, and the recursive call carries the change on to its
            // own children.
            foreach( ComponentHelper ci in ChildComponents )
            {
                ci.RemoveHandlers();
                ci.Enabled = Enabled;
                ci.UpdateEnabledState();
                ci.AddHandlers();
            }
        }

        /// <summary>
        /// Linked peers take this helper's Checked value, and children take it as their Enabled
        /// value, so checking a box enables its children. Example: A is checked and linked to
        /// unchecked B. B is detached and checked. B's own pass finds A already checked and skips
        /// it, enables B's children, then B spreads its enabled state.
        /// </summary>
        private void UpdateCheckedState()
        {
            foreach( ComponentHelper ci in LinkedComponents )
            {
                if( ci.Checked == Checked ) continue;
                ci.RemoveHandlers();
                ci.Checked = Checked;
                ci.UpdateCheckedState();
                ci.UpdateEnabledState();
                ci.AddHandlers();
            }

            foreach( ComponentHelper ci in ChildComponents )
            {
                ci.RemoveHandlers();
                ci.Enabled = Checked;
                ci.UpdateCheckedState();
                ci.UpdateEnabledState();
                ci.AddHandlers();
            }
        }

        /// <summary>
        /// Does nothing when the binding is incomplete, the value is null or the property has no
        /// setter. An Int32 property takes a decimal or a string by parsing its string form. 5m
        /// becomes 5 and the text "42" becomes 42, but 2.5m or non-numeric text makes int.Parse
        /// throw FormatException.
        /// </summary>
        public void WriteProperty()
        {
            if( (PropertyObject == null) || (PropertyName == null) ) 
                return;

            object val = Value;
            if( val == null )
                return;

            PropertyInfo pi = PropertyObject.GetType().GetProperty(PropertyName);

            if( !pi.CanWrite )
                return;

            // Types are matched by simple name, so Decimal and String here are System.Decimal and
            // System.String.
            if( (pi.PropertyType.Name == "Int32") && 
                (val.GetType().Name == "Decimal") )
            {
                val = int.Parse(val.ToString());
            }

            if( (pi.PropertyType.Name == "Int32") && 
                (val.GetType().Name == "String") )
            {
                val = int.Parse(val.ToString());
            }
            pi.SetValue(PropertyObject, val, null);
        }

        /// <summary>
        /// A null property value leaves the component as it is. Setting Value can raise the
        /// component's change events, and their handlers write the same value straight back through
        /// WriteProperty.
        /// </summary>
        public void ReadProperty()
        {
            if( (PropertyObject == null) || (PropertyName == null) ) 
                return;

            PropertyInfo pi = PropertyObject.GetType().GetProperty(PropertyName);

            if( !pi.CanRead )
                return;

            object val = pi.GetValue(PropertyObject, null); 

            if( val == null )
                return;

            Value = val;
        }
    
        #endregion
    
        #region Private member variables

        private EventHandler                pHandleEnabledChanged;
        private EventHandler                pHandleCheckedChanged;
        private EventHandler                pHandleChanged;
        private CancelEventHandler          pHandleValidating;

        private Component                   pComponent = null;
        private object                      pPropertyObject = null;
        private string                      pPropertyName = null;

        private ArrayList                   pLinkedComponents = new ArrayList();
        private ArrayList                   pChildComponents = new ArrayList();

        private Control                     pFocusControl = null;

        #endregion
    }
}
