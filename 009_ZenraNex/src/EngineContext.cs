/*
 * Groups the engine's shared state in one object: start time, component collections, managers,
 * servers and logic helpers. It has only public auto-properties with setters and no constructor,
 * so every reference-typed member stays null until some caller assigns it. Each holder of the
 * context sees the same references. No member depends on another or is checked here, so nothing
 * orders the assignments.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using MeldeNor.Performance;
using MeldeNor.SnifferTests;
using MeldeNor.Video;
using TelraNix;
using LanvoVo;
using AlveZa;
using AlveZa.Components.Communications;
using AlveZa.Components.Tags;
using AlveZa.FenbeTro;
using AlveZa.Interfaces;
using ValleTro;
using DorsaTia;
using DrameLix;
using CytaLio;
using CytaLio.Device;
using CytaLio.Transport;
using CytaLio.Transport.Modbus;
using MelmeRel;
using TormeMex;

namespace ZenraNex
{
    public class EngineContext
    {
        #region engine properties

        /// <summary>
        /// Defaults to DateTime.MinValue until set; nothing here assigns it.
        /// </summary>
        public DateTime StartTime { get; set; }

        // components
        public ScreenCapture Capture { get; set; }
        public NotifiableCollection<DataservSystem> BeltadorSisterSystems { get; set; }
        public RestrictedCollection<Notification> DrameLixs { get; set; }
        public SequenceCollection BeltadorManualOperations { get; set; }
        public ClientCollection BeltadorClients { get; set; }
        public RequestCollection BeltadorRequests { get; set; }
        public CycleCollection LanvoVos { get; set; }
        /// <summary>
        /// Separate from LanvoVos although of the same type. Nothing in this class keeps the
        /// two in step.
        /// </summary>
        public CycleCollection RunningCycles { get; set; }
        public PLCCollection CytaLios { get; set; }
        public TagList BeltadorTaglist { get; set; }
        public CalveVelItemCollection CalveVelItems { get; set; }
        public FlowmeterCollection BeltadorFlowmeters { get; set; }
        /// <summary>
        /// A plain List, so adding or removing devices raises no change notification, unlike the
        /// ObservableCollection below.
        /// </summary>
        public List<ModbusDevice> BeltadorModDevices { get; set; }
        public GbipDeviceCollection GbipDevices { get; set; }
        public ScanItemCollection BeltadorScanItems { get; set; }
        public TableCollection BeltadorTables { get; set; }
        public RelationCollection BeltadorTableRelations { get; set; }
        public BeltadorSampleCollection BeltadorStreamSamplings { get; set; }
        public Log Log { get; set; }
        public AutoStartCollection BeltadorAutoStarts { get; set; }
        public LeakPromptCollection BeltadorLeakPrompts { get; set; }
        public SecuritySessionCollection SecuritySessions { get; set; }
        /// <summary>
        /// Held apart from BeltadorDatabases; nothing here requires it to be one of that
        /// collection's entries.
        /// </summary>
        public FenbeTrobase BeltadorSystemDatabase { get; set; }
        public FenbeTrobaseCollection BeltadorDatabases { get; set; }
        public RecipeCollection BeltadorRecipes { get; set; }
        public LookupListCollection BeltadorLookups { get; set; }
        public PromptRequestCollection BeltadorPromptRequests { get; set; }
        /// <summary>
        /// ObservableCollection raises CollectionChanged on add, remove and clear, so bound views
        /// can follow changes.
        /// </summary>
        public ObservableCollection<KeyComponentModel> ValleTroModels { get; set; }
        /// <summary>
        /// Starts false until a caller sets it.
        /// </summary>
        public bool IsVerboseLogging { get; set; }
        public SecurityManager SecurityManager { get; set; }
        public CustomizationHandler CustomizationHandler { get; set; }
        public BeltadorMailManager MailHandler { get; set; }
        public DrameLixNestedHandler NotificationHandler { get; set; }
        public Listener BeltadorListener { get; set; }
        public FTPServer BeltadorFTP { get; set; }
        public PerformanceMonitor PerformanceMonitor { get; set; }
        /// <summary>
        /// Typed by interface, so any implementation can be assigned.
        /// </summary>
        public IRegularExpression RegularExpression { get; set; }

        // logic
        public EngineMethods Methods { get; set; }
        public UserConnection DummyClient { get; set; }
        /// <summary>
        /// Like the rest, replacing this through its setter changes what every holder of the
        /// context sees.
        /// </summary>
        public SnifferTestRepoBase SnifferTestRepo { get; set; }

        #endregion
    }

}
