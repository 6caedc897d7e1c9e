// A stand-in for Microsoft.Xaml.Behaviors.Wpf (not served here): the attached Interaction.Triggers collection, an
// EventTrigger that runs its actions when the named event of its element is raised, and an InvokeCommandAction that
// executes a bound command (with the event's arguments when PassEventArgsToCommand is set).
using System;
using System.Reflection;
using System.Windows;
using System.Windows.Input;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://schemas.microsoft.com/xaml/behaviors", "Microsoft.Xaml.Behaviors")]

namespace Microsoft.Xaml.Behaviors
{
    public static class Interaction
    {
        private static readonly DependencyProperty TriggersProperty = DependencyProperty.RegisterAttached(
            "ShadowTriggers", typeof(TriggerCollection), typeof(Interaction), new FrameworkPropertyMetadata(null));

        /// <summary>The element's triggers; XAML adds to this collection, and each trigger is hooked to the element.</summary>
        public static TriggerCollection GetTriggers(DependencyObject obj)
        {
            var triggers = (TriggerCollection)obj.GetValue(TriggersProperty);
            if (triggers == null)
            {
                // Held as a property value, the collection and its actions take the element's DataContext for bindings.
                triggers = new TriggerCollection(obj);
                obj.SetValue(TriggersProperty, triggers);
            }
            return triggers;
        }
    }

    public sealed class TriggerCollection : FreezableCollection<TriggerBase>
    {
        private readonly DependencyObject associatedObject;

        internal TriggerCollection(DependencyObject associatedObject)
        {
            this.associatedObject = associatedObject;
            ((System.Collections.Specialized.INotifyCollectionChanged)this).CollectionChanged += (s, e) =>
            {
                // Triggers removed from the collection stay hooked to the element here; the
                // library detaches a trigger when it leaves the collection.
                if (e.NewItems == null) return;
                foreach (TriggerBase t in e.NewItems) t.Attach(this.associatedObject);
            };
        }

        protected override Freezable CreateInstanceCore() => new TriggerCollection(associatedObject);
    }

    [ContentProperty("Actions")]
    public abstract class TriggerBase : Freezable
    {
        public TriggerActionCollection Actions { get; } = new TriggerActionCollection();

        protected DependencyObject AssociatedObject { get; private set; }

        internal void Attach(DependencyObject obj)
        {
            AssociatedObject = obj;
            OnAttached();
        }

        protected virtual void OnAttached() { }

        protected void InvokeActions(object parameter)
        {
            foreach (TriggerAction action in Actions) action.CallInvoke(parameter);
        }
    }

    public sealed class TriggerActionCollection : FreezableCollection<TriggerAction>
    {
    }

    public class EventTrigger : TriggerBase
    {
        /// <summary>
        /// A plain, unbindable property with no default, so a trigger without a name fails on
        /// attach; the library's is a dependency property that defaults to Loaded.
        /// </summary>
        public string EventName { get; set; }

        protected override void OnAttached()
        {
            EventInfo info = AssociatedObject.GetType().GetEvent(EventName);
            if (info == null) throw new ArgumentException($"'{AssociatedObject.GetType().Name}' has no event '{EventName}'.");
            MethodInfo raised = typeof(EventTrigger).GetMethod(nameof(OnEvent), BindingFlags.NonPublic | BindingFlags.Instance);
            info.AddEventHandler(AssociatedObject, Delegate.CreateDelegate(info.EventHandlerType, this, raised));
        }

        private void OnEvent(object sender, EventArgs e) => InvokeActions(e);

        protected override Freezable CreateInstanceCore() => new EventTrigger();
    }

    public abstract class TriggerAction : Freezable
    {
        internal void CallInvoke(object parameter) => Invoke(parameter);

        protected abstract void Invoke(object parameter);
    }

    public sealed class InvokeCommandAction : TriggerAction
    {
        public static readonly DependencyProperty CommandProperty = DependencyProperty.Register(
            nameof(Command), typeof(ICommand), typeof(InvokeCommandAction));

        public ICommand Command { get => (ICommand)GetValue(CommandProperty); set => SetValue(CommandProperty, value); }

        public bool PassEventArgsToCommand { get; set; }

        /// <summary>
        /// There is no CommandParameter here: the command gets the event's arguments or null, while
        /// the library passes CommandParameter when one is set.
        /// </summary>
        protected override void Invoke(object parameter)
        {
            object argument = PassEventArgsToCommand ? parameter : null;
            if (Command != null && Command.CanExecute(argument)) Command.Execute(argument);
        }

        protected override Freezable CreateInstanceCore() => new InvokeCommandAction();
    }
}
