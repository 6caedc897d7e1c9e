/*
 * These enums classify manual operations: the kind of action a step performs, the direction a
 * field's data flows, and what starts the operation.
 */
namespace MeldeNor.Engine.ManualOperation
{
    public enum OperationType
    {
        Prompt,
        PLCRead,
        PLCWrite,
        DatabaseRead,
        DatabaseWrite,
        PerformCustomAction,
        AnalogCalibration
    }

    public enum OperationFieldDirection
    {
        Input,
        Output,
        HMI
    }

    public enum TriggerTypes
    {
        UserInitiated,
        PLCValue,
        ParentOperation,
        UserInitiated_NoMenu,
        UserInitiated_PasswordProtected
    }
}
