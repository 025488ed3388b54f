/*
 * Links components of a form or container through ComponentHelper wrappers kept in one list and
 * created on demand by Add. A link can be two-way, run from a checked parent to a child it
 * enables, point a toggle at a focus control, or tie a component to a property name of a shared
 * property object. AutoLinkProperties finds that last kind by control name. DrawBevelLineCaption
 * is a standalone painting routine.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Collections;
using System.Reflection;

namespace JALVETOR.Indolence
{
  // Class for linking (or associating) GUI components.
  public class GuiHelper
  {
    public GuiHelper(Form form)
    {
      Controls = form.Controls;
    }

    public GuiHelper(Control control)
    {
      Controls = control.Controls;
    }

    /// <summary>
    /// Matches by reference, so each component has at most one helper while helpers are added only
    /// through Add.
    /// </summary>
    private ComponentHelper Find(Component component)
    {
      foreach (ComponentHelper c in Components)
      {
        if (c.Component == component)
          return c;
      }

      return null;
    }

    /// <summary>
    /// Draws an 8-pixel line, the caption, and then an etched line to the right edge, all centred
    /// vertically, with the system's own pens and brush.
    /// </summary>
    public static void DrawBevelLineCaption(Graphics g, string caption, Control control)
    {
      int lead=8;
      int left=0;
      int right=control.Width-1;
      int height=control.Height;
      int middle=control.Height/2;
      SizeF sz=g.MeasureString(caption, control.Font);
      
      g.DrawLine(SystemPens.ControlDark, left, middle, left+lead, middle);
      g.DrawLine(SystemPens.ControlLightLight, left, middle+1, left+lead, middle+1);
      g.DrawString(caption, control.Font, SystemBrushes.ControlText, left+lead+2, (height-control.Font.Height)/2);
      // For a control 200 wide and a caption 50 wide, the text starts at x=10 and this line runs
      // from x=62 to x=199, leaving a gap after the text.
      g.DrawLine(SystemPens.ControlDark, left+lead+4+sz.Width, middle, right, middle);
      g.DrawLine(SystemPens.ControlLightLight, left+lead+4+sz.Width, middle+1, right, middle+1);
    }

    public ComponentHelper Add(Component component)
    {
      ComponentHelper r = Find(component);

      if (r != null) return r;

      r = new ComponentHelper(component);
      // A helper takes the property object that is current when it is created; setting
      // PropertyObject later leaves earlier helpers unchanged.
      r.PropertyObject = PropertyObject;
      Components.Add(r);
      return r;
    }

    void ScanControlsFor(string name, Control.ControlCollection controls)
    {
      foreach(Control c in controls)
      {
        // Recurses into the children first, so nested controls at any depth are matched.
        ScanControlsFor(name, c.Controls);

        if (ComponentHelper.IsKnown(c))
        {
          // This is a suffix match: for a property Name, known controls named txtName and
          // lblFirstName both match, and each is linked.
          if (c.Name.EndsWith(name))
            LinkProperty(name, c);
        }
      }
    }

    public void AutoLinkProperties()
    {
      if (PropertyObject == null) return;

      foreach(PropertyInfo p in PropertyObject.GetType().GetProperties())
      {
        if (p.CanWrite)
          ScanControlsFor(p.Name, Controls);
      }
    }

    public void LinkProperty(string name, Component comp)
    {
      ComponentHelper c = Add(comp);
      
      c.PropertyName = name;
    }

    public void Link(Component source, Component dest)
    {
      ComponentHelper cs = Add(source);
      ComponentHelper cd = Add(dest);

      cs.LinkedComponents.Add(cd);
      cd.LinkedComponents.Add(cs);
    }

    public void LinkChecked(Component source, Component dest)
    {
      ComponentHelper cs = Add(source);
      ComponentHelper cd = Add(dest);

      cs.ChildComponents.Add(cd);
      // The link is one-way, since only the source lists the child. The child's Enabled is set
      // now, from whether the source is enabled and checked.
      cd.Enabled = cs.Enabled && cs.Checked;
    }

    public void LinkFocus(Component source, Control dest)
    {
      ComponentHelper cs = Add(source);
      
      // A source that is not toggleable gets no focus target, and no error is raised.
      if (cs.IsToggleable)
        cs.FocusControl = dest;
    }

    public Control.ControlCollection Controls
    {
      get { return pControls; }
      set { pControls = value; }
    }

    public ArrayList Components
    {
      get { return pComponents; }
    }

    public Object PropertyObject
    {
      get { return pPropertyObject; }
      set { pPropertyObject = value; }
    }

    private Control.ControlCollection pControls;
    private ArrayList pComponents = new ArrayList();
    private Object pPropertyObject = null; 
  }
}
