using System;

#pragma warning disable 1591, 612, 3021

namespace MeldeNor.Annotations
{
    /// <summary>
    ///     Indicates how method, constructor invocation or property access
    ///     over collection type affects the contents of the collection.
    /// </summary>
    [Flags]
    public enum CollectionAccessType
    {
        /// <summary>Method does not use or modify content of the collection.</summary>
        None = 0,

        /// <summary>Method only reads content of the collection but does not modify it.</summary>
        Read = 1,

        /// <summary>Method can change content of the collection but does not add new elements.</summary>
        ModifyExistingContent = 2,

        /// <summary>Method can add new elements to the collection.</summary>
        UpdatedContent = 6
    }

    /// <summary>
    /// Specifies the condition checked by an assertion method.
    /// </summary>
    public enum AssertionConditionType
    {
        /// <summary>
        /// The value is expected to be true.
        /// </summary>
        IS_TRUE = 0,

        /// <summary>
        /// The value is expected to be false.
        /// </summary>
        IS_FALSE = 1,

        /// <summary>
        /// The value is expected to be null.
        /// </summary>
        IS_NULL = 2,

        /// <summary>
        /// The value is expected not to be null.
        /// </summary>
        IS_NOT_NULL = 3
    }

    /// <summary>
    ///     Specifies which parts of the marked entity are considered to be used implicitly
    ///     and should not be reported as unused.
    /// </summary>
    [Flags]
    public enum ImplicitUseKindFlags
    {
        /// <summary>Value is assumed to be in use.</summary>
        Default = Access | Assign | InstantiatedWithFixedConstructorSignature,

        /// <summary>Referenced explicitly.</summary>
        Access = 1,

        /// <summary>Assigned explicitly.</summary>
        Assign = 2,

        /// <summary>Instantiated with fixed constructor signature.</summary>
        InstantiatedWithFixedConstructorSignature = 4,

        /// <summary>Instantiated with unknown constructor signature.</summary>
        InstantiatedNoFixedConstructorSignature = 8
    }

    /// <summary>
    ///     Specifies the target of a ImplicitUseKindFlags
    /// </summary>
    [Flags]
    public enum ImplicitUseTargetFlags
    {
        /// <summary>Value is used implicitly.</summary>
        Default = Itself,

        /// <summary>Value is used by itself.</summary>
        Itself = 1,

        /// <summary>Members of the entity are used.</summary>
        Members = 2,

        /// <summary>Inheritors of the entity are used.</summary>
        WithInheritors = 4,

        /// <summary>The entity and its members are used.</summary>
        WithMembers = Itself | Members
    }
}

#pragma warning restore 1591
