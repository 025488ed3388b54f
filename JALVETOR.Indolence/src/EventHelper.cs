/*
 * Uses reflection to connect a handler object's methods to a source object's events by naming
 * convention. CreateHandlers runs in the constructors that take arguments. It builds one delegate
 * for each public source event that has a public handler method with a matching name and matching
 * parameter types, and stores the delegate in a table keyed by the event. AddHandlers subscribes
 * these delegates to the source, and RemoveHandlers unsubscribes them. With the parameterless
 * constructor, all three properties must be set before CreateHandlers is called.
 */
using System;
using System.Windows.Forms;
using System.Reflection;
using System.Collections;

namespace JALVETOR.Indolence
{
	/// <summary>
  /// Helper class for Form event handling
	/// </summary>
  public class EventHelper
  {
    public EventHelper()
    {
      pHandlers = new Hashtable();
    }

    public EventHelper(string sourceName, object sourceObj, object handlerObj) : this()
    {
      SourceName = sourceName;
      SourceObject = sourceObj;
      HandlerObject = handlerObj;
      CreateHandlers();
    }

    public EventHelper(Control sourceObj, object handlerObj) : this()
    {
      SourceName = sourceObj.Name;
      SourceObject = sourceObj;
      HandlerObject = handlerObj;
      CreateHandlers();
    }

    /// <summary>
    /// Compares parameter types position by position; parameter names and the return type are not
    /// checked.
    /// </summary>
    private bool SameParameters(ParameterInfo[] testParams, ParameterInfo[] handlerParams)
    {
      if (testParams.Length != handlerParams.Length)
        return false;

      for (int pos = 0; pos < testParams.Length; pos++)
      {
        if (!testParams[pos].ParameterType.Equals(handlerParams[pos].ParameterType))
          return false;
      }

      return true;
    }

    private MethodInfo GetHandlerMethod(String methodName, ParameterInfo[] handlerParams)
    {
      // Type.GetMethod with only a name finds public methods, and throws AmbiguousMatchException
      // if the name is overloaded.
      MethodInfo method = HandlerObject.GetType().GetMethod(methodName);

      if (method == null)
        return null;

      if (!SameParameters(method.GetParameters(), handlerParams))
        return null;
      
      return method;
    }

    public void CreateHandlers()
    {
      Type handlerType = HandlerObject.GetType();
      EventInfo[] events = SourceObject.GetType().GetEvents();

      foreach (EventInfo ev in events)
      {
        // For SourceName "okButton" and the event Click, this looks for okButton_HandleClick,
        // which must take (object, EventArgs) to match EventHandler.Invoke.
        string methodName = SourceName + "_Handle" + ev.Name;
        Type evType = ev.EventHandlerType;
        MethodInfo invoke = evType.GetMethod("Invoke");
        ParameterInfo[] parms = invoke.GetParameters();

        MethodInfo handlerMethod = GetHandlerMethod(methodName, parms);
        if (handlerMethod != null)
        {
          // An instance method is bound to the handler object; a static one needs no target.
          Delegate handler;
          if (handlerMethod.IsStatic)
            handler = Delegate.CreateDelegate(evType, handlerMethod);
          else
            handler = Delegate.CreateDelegate(evType, HandlerObject, handlerMethod);
          // The table is keyed by EventInfo, so a second CreateHandlers call on the same instance
          // throws, because Hashtable.Add rejects an existing key.
          pHandlers.Add(ev, handler);
        }
      }
    }

    public void AddHandlers()
    {
      foreach (DictionaryEntry d in pHandlers)
      {
        EventInfo ev = d.Key as EventInfo;
        ev.AddEventHandler(SourceObject, (Delegate)d.Value);
      }
    }

    public void RemoveHandlers()
    {
      foreach (DictionaryEntry d in pHandlers)
      {
        EventInfo ev = d.Key as EventInfo;
        // Removes the same delegate instances that AddHandlers attached, so each subscription is
        // matched.
        ev.RemoveEventHandler(SourceObject, (Delegate)d.Value);
      }
    }

    public String SourceName
    {
      get { return pSourceName; }
      set { pSourceName = value; }
    }

    public object SourceObject
    {
      get { return pSourceObj; }
      set { pSourceObj = value; }
    }

    public object HandlerObject
    {
      get { return pHandlerObj; }
      set { pHandlerObj = value; }
    }

    private Hashtable pHandlers;
    private String pSourceName;
    private object pSourceObj = null;
    private object pHandlerObj = null;
  }
}
