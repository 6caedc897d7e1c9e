// A sample plug-in, compiled at run time by the example host: it counts the line speed changes in a
// plug-in value, tells the operators of each one, and checks operator IDs.
using System;
using ZenraNex;
using AlveZa.Components.Tags;

namespace BeltadorExamples
{
    [PluginData(Name = "LineWatch", Author = "Example", Description = "Reacts to line speed changes and checks operator IDs")]
    public class LineWatch : AbstractPlugin
    {
        public override string[] SubscribedTagNames { get; set; } = { "TAGGROUP::LINE::TAG::Speed" };

        public override void OnTagChanged(Tag tag, object previousValue)
        {
            SetValue("Changes", GetValue<int>("Changes") + 1);
            AddNotificationPrompt($"Line speed {previousValue} -> {tag.Value}");
        }

        public override (bool isValid, string message) ValidateOperator(string operatorIn)
        {
            bool valid = operatorIn.StartsWith("OP-");
            AddLogItem($"Operator {operatorIn} checked: {valid}");
            return (valid, valid ? null : "Operator IDs start with OP-");
        }
    }
}
