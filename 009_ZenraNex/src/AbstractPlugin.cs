using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;
using LanvoVo;
using AlveZa;
using AlveZa.Components.Communications;
using AlveZa.Components.Tags;
using AlveZa.FenbeTro;
using CytaLio;
using CytaLio.Device;
using IxvoNix;
using Attribute = System.Attribute;
using Exception = System.Exception;
using Rule = IxvoNix.Rule;

namespace ZenraNex
{
    public abstract class AbstractPlugin
    {
        /// <summary>
        /// Only a default is set here; nothing in this class reads or changes Severity, LastError,
        /// Filename or TaskCancelled after construction.
        /// </summary>
        public ErrorSeverity Severity { get; set; } = ErrorSeverity.Infrequent;
        public DateTime LastError { get; set; }
        public string Filename { get; set; }
        public Task TrackedTask { get; set; }
        public bool TaskCancelled { get; set; }
        public CancellationTokenSource CancelTokenSource { get; } = new CancellationTokenSource();

        public virtual bool ShowRecipeLoading { get; set; } = false;

        #region Destructor
        /// <summary>
        /// Destructor for this plugin.  Cancels the Tasks
        /// </summary>
        ~AbstractPlugin()
        {
            // A finalizer runs on the finalizer thread, so any exception from the token source or
            // the task is swallowed here to avoid ending the process.
            try
            {
                TaskCancelled = true;
                CancelTokenSource.Cancel();
                if (TrackedTask != null)
                {
                    // Dispose is only called for these three statuses; a task that is still
                    // running or waiting for activation is left alone, because disposing a task
                    // that has not finished throws.
                    if (
                        TrackedTask.Status == TaskStatus.Canceled ||
                        TrackedTask.Status == TaskStatus.RanToCompletion ||
                        TrackedTask.Status == TaskStatus.WaitingToRun)
                    {
                        TrackedTask?.Dispose();
                    }
                }
            }
            catch(Exception) { }
        }
        #endregion
        #region Helper Functions

        /// <summary>
        /// Helper Function that shows Base64 or Path Image to the user.
        /// </summary>
        /// <param name="description">Body of the Prompt</param>
        /// <param name="imageData">Base64 Data or a valid image path</param>
        /// <param name="isBase64">True for Base 64, or False for Image Path</param>
        /// <returns>True for successful post of image, false for error or rejection</returns>
        public bool ShowImageToUser(string description, string imageData, bool isBase64 = true)
        {
            try
            {
                // The image value carries a type prefix. A path gets wrapped in double quotes
                // unless it already starts with one, so C:\a b.png becomes "C:\a b.png".
                var imageParam = isBase64
                    ? "IMAGEBASE64::" + imageData
                    : "IMAGEPATH::" + (imageData.StartsWith("\"") ? imageData : $"\"{imageData}\"");

                // Trigger and operation both use the name PluginImagePrompt, and the CHANGE
                // trigger watches this full tag name for the literal value 1.
                string tagFullName = $"TAGGROUP::DATASERVTAGS::TAG::{"PluginImagePrompt"}";
                // Create a Trigger Tag.  This will trigger the Trigger thru a tag change
                AlveZa.Components.Tags.Tag tagTrigger = new AlveZa.Components.Tags.Tag("PluginImagePrompt", "DATASERVTAGS", "",
                    Tag.Tag_Type.DInt, -1, "", 0);
                // AddOrUpdateIfNew lets repeated calls reuse the same trigger tag instead of
                // adding a duplicate.
                Context.BeltadorTaglist.AddOrUpdateIfNew(tagTrigger);

                // Create an operation that will wait for that tag to be triggered.
                Operation operationPrompt = new Operation("PluginImagePrompt", Operation.OperationType.Prompt_OK, "", Operation.TriggerTypes.PLCValue, tagFullName, "LITERAL::1", "", Prompt.PromptTypes.Operation, "")
                {
                    CommandGUID = String.Empty,
                };
                // The image is attached as a DISPLAY field, so the operator sees it without being
                // asked for input.
                operationPrompt.OperationFields.Add(new OperationField(imageParam, "", OperationField.OperationFieldDirection.HMI, "", description, true, "Image", typeof(string)));

                // The sequence is registered only once. Later calls do not replace the operation
                // stored in it, but each call passes its own operation with the current image to
                // IssueOperationRequest.
                if (Context.BeltadorManualOperations.Cast<Sequence>().FirstOrDefault(o => o.Name == "PluginImageSequence") == null)
                {
                    Sequence seq = new Sequence("PluginImageSequence");
                    seq.Operations.Add(operationPrompt);
                    seq.EntryPoint = "PluginImagePrompt";
                    Context.BeltadorManualOperations.Add(seq);
                }

                // The tag value is set to 1 before it is written so that it matches the LITERAL::1
                // trigger condition.
                tagTrigger.Value = 1f;
                WriteSpecificTag(tagTrigger);
                Context.Methods.IssueOperationRequest(operationPrompt, null);
                // This only checks the local tag object that was just set to 1. Once the write and
                // the request return without throwing, the result is true, whether or not the
                // operator has seen the image.
                return (Convert.ToSingle(tagTrigger.Value) == 1f);
            }
            catch (Exception)
            {
                // Any failure along the way, including a null imageData when isBase64 is false, is
                // reported as false.
                return false;
            }
        }
        /// <summary>
        /// Helper function that closes all images that are open on the HMI
        /// </summary>
        /// <returns></returns>
        public bool CloseImages()
        {
            // This must match the trigger name used by ShowImageToUser. If the tag was never
            // created, nothing is written.
            var tagFullName = $"TAGGROUP::DATASERVTAGS::TAG::{"PluginImagePrompt"}";
            var triggerTag = Context.BeltadorTaglist.Tag(tagFullName);
            if (triggerTag != null)
            {
                // The tag is written as -1 and then 0, which produces two value changes; the tag
                // ends at 0, its creation value.
                triggerTag.Value = -1;
                WriteSpecificTag(triggerTag);
                triggerTag.Value = 0;
                WriteSpecificTag(triggerTag);
            }
            // The result is always true, whether or not the tag existed.
            return true;
        }


        /// <summary>
        /// Parses a field name that may signal a lookup list: "LOOKUPLIST::ColorChoice".
        /// </summary>
        private static (string uiLabel, string lookupList, System.Type dataType) ParseFieldNameForLookupList(string fieldName)
        {
            // The prefix is compared ordinally and is case-sensitive. A null or empty name falls
            // through unchanged as a plain string field.
            if (!string.IsNullOrEmpty(fieldName) && fieldName.StartsWith("LOOKUPLIST::", StringComparison.Ordinal))
            {
                var list = fieldName.Substring("LOOKUPLIST::".Length);
                // For LOOKUPLIST::ColorChoice, both the label and the list are ColorChoice, and
                // the chosen value is typed as int.
                return (list, list, typeof(int));
            }
            return (fieldName, "", typeof(string));
        }

        /// <summary>
        /// Helper function to prompt the user.  Null fieldName for prompt only, not null for a prompt for user text or a lookup-list selection.
        /// The closeCallback allows custom exit behavior.
        /// </summary>
        /// <param name="title"></param>
        /// <param name="fieldName">Non-null to prompt for text input, or "LOOKUPLIST::ListName" to prompt for a selection from a dataserv LookupList.</param>
        /// <param name="closeCallback"></param>
        /// <returns></returns>
        public string PromptForUserInput(string title, string fieldName = null, Func<bool> closeCallback = null)
        {
            // Only a null fieldName gives a plain prompt. Any other value, including an empty
            // string, adds input and output fields.
            string resultValue;

            var tagFullName = $"TAGGROUP::DATASERVTAGS::TAG::{"PluginPrompt"}";
            var tagResultName = $"TAGGROUP::DATASERVTAGS::TAG::{"PluginPromptResult"}";
            // Create a Trigger Tag.  This will trigger the Trigger thru a tag change
            Tag tagTrigger = new Tag("PluginPrompt", "DATASERVTAGS", "", Tag.Tag_Type.DInt, -1, "", 0);
            // Create a Result Tag for the User Input operation to write the response to
            Tag tagResult = new Tag("PluginPromptResult", "DATASERVTAGS", "", Tag.Tag_Type.STR, -1,
                "", "-1");
            // The trigger starts at 0 and the result at the string "-1". The string "-1" is the
            // "no answer yet" sentinel that the wait loop below looks for.
            Context.BeltadorTaglist.AddOrUpdateIfNew(tagTrigger);
            Context.BeltadorTaglist.AddOrUpdateIfNew(tagResult);

            // Create an operation that will wait for that tag to be triggered.
            Operation operationPrompt = new Operation("PluginPrompt", Operation.OperationType.Prompt_OK, title, Operation.TriggerTypes.PLCValue, tagFullName, "LITERAL::1", "", Prompt.PromptTypes.Operation, "")
            {
                CommandGUID = String.Empty
            };
            // Without a fieldName the prompt only confirms, and the write operation below writes
            // LITERAL::1 to the result tag.
            if (fieldName != null)
            {
                var (uiName, lookupList, dataType) = ParseFieldNameForLookupList(fieldName);
                operationPrompt.OperationFields.Add(new OperationField(String.Empty, null, OperationField.OperationFieldDirection.Input,
                                                        lookupList, uiName, true, "Value", dataType));
                operationPrompt.OperationFields.Add(new OperationField("Value", "Value", OperationField.OperationFieldDirection.Output,
                                                        "", uiName, true, "ValueOut", typeof(string)));
            }
            // After the prompt, the spawned PluginPromptWrite operation copies the operator's
            // value into tagResultName; the wait loop depends on this.
            operationPrompt.SpawnOperations.Add(new SpawnOperation("PluginPromptWrite", "Operation.TriggerTypes.PLCValue",
                                                                   tagFullName, "LITERAL::1"));
            Operation operationPromptWriteUserInputToTag = new Operation("PluginPromptWrite", Operation.OperationType.PLCWrite, title,
                Operation.TriggerTypes.UserInitiated, tagFullName, "LITERAL::1", "", Prompt.PromptTypes.NONE, "")
            {
                WriteTags = new[] { tagResultName }
            };
            operationPromptWriteUserInputToTag.OperationFields.Add(new OperationField(fieldName == null ? "LITERAL::1" : "Value", tagResultName, OperationField.OperationFieldDirection.Input, "",
                                                                            fieldName == null ? null : ParseFieldNameForLookupList(fieldName).uiLabel, true, "Value", typeof(string)));
            
            
            // If the user input prompt isn't already in the list of Manual Operations, add it.
            if (Context.BeltadorManualOperations.Cast<Sequence>().FirstOrDefault(o => o.Name == "PluginSequence") == null)
            {
                Sequence seq = new Sequence("PluginSequence");
                seq.Operations.Add(operationPrompt);
                seq.Operations.Add(operationPromptWriteUserInputToTag);
                seq.EntryPoint = "PluginPrompt";
                Context.BeltadorManualOperations.Add(seq);
            }
            else
            {
                // The write operation copies "Value" or LITERAL::1 by whether fieldName is given, so
                // an earlier call's is replaced by this call's.
                Context.BeltadorManualOperations["PluginSequence"].Operations["PluginPromptWrite"] = operationPromptWriteUserInputToTag;
            }

            // The trigger is written as 1 to match the LITERAL::1 condition, then the prompt is
            // issued directly.
            tagTrigger.Value = 1f;
            WriteSpecificTag(tagTrigger);
            Context.Methods.IssueOperationRequest(operationPrompt, null);

            // Preset to the sentinel, so a closeCallback that breaks the wait before any answer
            // makes the method return "-1".
            resultValue = "-1";
            // Wait for the Operator's Prompt Result to update, via blocking spin
            SpinWait.SpinUntil(() =>
            {
                // Read the Result Tag populated by the manual operation.
                var tResult = Context.BeltadorTaglist.Tag(tagResultName).Value?.ToString();
                resultValue = tResult;
                if (tResult == "-1") // Still waiting...
                {
                    // A null callback counts as false, which keeps the loop waiting.
                    return closeCallback?.Invoke() ?? false; // Keep spinning unless the user calls to break
                }
                return true;
            });

            // Reset the result tags to the default value.
            Context.BeltadorTaglist.Tag(tagResultName).Value = "-1";
            // The trigger goes back to 0 so that the next call's write of 1 is a change again and
            // fires the CHANGE trigger.
            tagTrigger.Value = 0F;
            WriteSpecificTag(tagTrigger);

            return resultValue;
        }

        /// <summary>
        /// Helper function to prompt the user for multiple field names/inputs simultaneously in one Prompt.
        /// Similar to PromptForUserInput, but accepts an array of field names which will be used to create multiple manufacturing dynamic fields for the Prompt.
        /// The order of results matches the order of fieldNames.
        /// </summary>
        /// <param name="title"></param>
        /// <param name="fieldNames">Array of field names/labels for the prompt (order matters and matches return values)</param>
        /// <param name="closeCallback"></param>
        /// <returns>Array of string results in the same order as fieldNames</returns>
        public string[] PromptForManyInputs(string title, string[] fieldNames, Func<bool> closeCallback = null)
        {
            // Empty or null input throws instead of showing a prompt that has no fields.
            if (fieldNames == null || fieldNames.Length == 0)
            {
                throw new ArgumentException("fieldNames must contain at least one entry.", nameof(fieldNames));
            }

            var tagFullName = $"TAGGROUP::DATASERVTAGS::TAG::{"PluginPromptMany"}";
            var resultTagFullPaths = new string[fieldNames.Length];
            var resultTagNames = new string[fieldNames.Length];
            
            for (int i = 0; i < fieldNames.Length; i++)
            {
                // Result tags are indexed by position, so a three-field call uses
                // PluginPromptManyResult_0 through PluginPromptManyResult_2. These tags are shared
                // between calls that have the same number of fields.
                resultTagNames[i] = $"PluginPromptManyResult_{i}";
                resultTagFullPaths[i] = $"TAGGROUP::DATASERVTAGS::TAG::{resultTagNames[i]}";
            }

            // Create a Trigger Tag.  This will trigger the Trigger thru a tag change
            Tag tagTrigger = new Tag("PluginPromptMany", "DATASERVTAGS", "", Tag.Tag_Type.DInt, -1, "", 0);
            Context.BeltadorTaglist.AddOrUpdateIfNew(tagTrigger);
            
            // Create a Result Tag for each field to hold the operator's response
            for (int i = 0; i < fieldNames.Length; i++)
            {
                // Every result tag starts at the "-1" sentinel, which means "no answer".
                Tag tagResult = new Tag(resultTagNames[i], "DATASERVTAGS", "", Tag.Tag_Type.STR, -1, "", "-1");
                Context.BeltadorTaglist.AddOrUpdateIfNew(tagResult);
            }

            // Create an operation that will wait for the trigger tag to be triggered and prompt the operator.
            // Build the operation with multiple manufacturing dynamic fields (one per fieldName).
            Operation operationPrompt = new Operation("PluginPromptMany", Operation.OperationType.Prompt_OK, title,
                Operation.TriggerTypes.PLCValue, tagFullName, "LITERAL::1", "", Prompt.PromptTypes.Operation, "")
            {
                CommandGUID = String.Empty
            };

            // Add one OperationField per fieldName (names for UI). For each field, create the input and output entries.
            for (int i = 0; i < fieldNames.Length; i++)
            {
                var (uiName, lookupList, dataType) = ParseFieldNameForLookupList(fieldNames[i]);
                // Field ids are Value_0, Value_1 and so on. Each write field below reads the field
                // with the same index, which keeps the results in the order of fieldNames.
                string fieldId = $"Value_{i}";
                operationPrompt.OperationFields.Add(new OperationField(fieldId, fieldId, OperationField.OperationFieldDirection.Input,
                                                       lookupList, uiName, true, fieldId, dataType));
                operationPrompt.OperationFields.Add(new OperationField(fieldId, fieldId, OperationField.OperationFieldDirection.Output,
                                                       "", uiName, true, $"ValueOut_{i}", typeof(string)));
            }

            // After the Prompt, we'll write the user input to the tag
            operationPrompt.SpawnOperations.Add(new SpawnOperation("PluginPromptManyWrite", "Operation.TriggerTypes.PLCValue", tagFullName, "LITERAL::1"));

            // WriteUserInputToTag current field values
            Operation operationPromptWriteUserInputToTag = new Operation("PluginPromptManyWrite", Operation.OperationType.PLCWrite, title, Operation.TriggerTypes.UserInitiated, tagFullName, "LITERAL::1", "", Prompt.PromptTypes.NONE, "")
            {
                WriteTags = resultTagFullPaths
            };

            // For each field, write the operator field value to the corresponding result tag
            for (int i = 0; i < fieldNames.Length; i++)
            {
                string fieldId = $"Value_{i}";
                var (uiName, _, _) = ParseFieldNameForLookupList(fieldNames[i]);
                operationPromptWriteUserInputToTag.OperationFields.Add(new OperationField(fieldId, resultTagFullPaths[i],
                                                       OperationField.OperationFieldDirection.Input, "", uiName + "_WriteDisplay", true, $"{fieldId}_Write", typeof(string)));
            }

            // Add an operation to the seq that prompts the operator to respond
            var sequenceName = $"PluginSequenceMany_{fieldNames.Length}";
            if (Context.BeltadorManualOperations.Cast<Sequence>().FirstOrDefault(o => o.Name == sequenceName) == null)
            {
                Sequence seq = new Sequence(sequenceName);
                seq.Operations.Add(operationPrompt);
                seq.Operations.Add(operationPromptWriteUserInputToTag);
                seq.EntryPoint = "PluginPromptMany";
                Context.BeltadorManualOperations.Add(seq);
            }

            // Trigger the prompt
            tagTrigger.Value = 1f;
            WriteSpecificTag(tagTrigger);
            Context.Methods.IssueOperationRequest(operationPrompt, null);

            // Initialize results to a default
            var results = Enumerable.Repeat("-1", fieldNames.Length).ToArray();

            // Wait for all the Operator's Prompt results to update, via a blocking spin
            SpinWait.SpinUntil(() =>
            {
                // The wait finishes only when every field holds something other than "-1"; an
                // operator answer of exactly "-1" is treated as no answer.
                bool allReady = true;
                for (int i = 0; i < fieldNames.Length; i++)
                {
                    // A missing tag or a null value counts as "-1" instead of throwing.
                    results[i] = Context.BeltadorTaglist.Tag(resultTagFullPaths[i])?.Value?.ToString() ?? "-1";
                    if (results[i] == "-1")
                    {
                        allReady = false;
                    }
                }
                if (allReady)
                {
                    return true;
                }
                // Keep spinning unless the user calls to break
                Thread.Sleep(500);
                // A null callback counts as false, so the loop keeps waiting for every field.
                return closeCallback?.Invoke() ?? false;
            });

            // Reset the result tags to the default value.
            for (int i = 0; i < fieldNames.Length; i++)
            {
                // Reset only locally, so the next call with the same field count starts from the
                // sentinels.
                var tag = Context.BeltadorTaglist.Tag(resultTagFullPaths[i]);
                if (tag != null)
                {
                    tag.Value = "-1";
                }
            }

            // Reset the trigger tag to the default
            tagTrigger.Value = 0F;
            WriteSpecificTag(tagTrigger);

            return results;
        }

        /// <summary>
        /// Update a CalveVel item
        /// </summary>
        /// <param name="name"></param>
        /// <param name="value"></param>
        /// <returns></returns>
        public bool UpdateEnvironmentItem<T>(string name, T value)
        {
            // The name and value are placed into the query without URL encoding, so & or = inside
            // them would split the parameters. Success is detected by looking for this text in the
            // response body.
            return new WebClient().DownloadString($"http://localhost:{Context.BeltadorListener.Port}/UpdateEnvironmentItem?ITEMNAME={name}&ITEMVALUE={value}").Contains("Environment Updated Successfully");
        }

        /// <summary>
        /// Show a MessageBox-type of prompt to the user via the HMI
        /// </summary>
        /// <remarks>This Prompt does not have a result handler and uses a black background!</remarks>
        public async Task<bool> ShowQuickPrompt(string message, Prompt.PromptTypes promptType = Prompt.PromptTypes.OK_CANCEL, System.Windows.Forms.DialogResult expected = System.Windows.Forms.DialogResult.Yes)
        {
            PromptRequest answer = await ShowUserPrompt(message, promptType);
            // A null answer counts as false. Answer is cast to DialogResult and compared with the
            // expected value, which defaults to Yes; an OK/Cancel prompt answers OK for Yes.
            return answer != null && (System.Windows.Forms.DialogResult)answer.Answer == (promptType == Prompt.PromptTypes.OK_CANCEL && expected == System.Windows.Forms.DialogResult.Yes ? System.Windows.Forms.DialogResult.OK : expected);
        }

        /// <summary>
        /// Show a MessageBox-type of prompt to the user via the HMI
        /// </summary>
        /// <remarks>This Prompt does not have a result handler and uses a black background!</remarks>
        public async Task<PromptRequest> ShowUserPrompt(string message, Prompt.PromptTypes promptType = Prompt.PromptTypes.OK_CANCEL)
        {
            // This always uses the first cycle and a placeholder /STATUS request on DummyClient.
            // An empty LanvoVos list throws here.
            return await Context.Methods.ShowUserPrompt(new Request(Context.DummyClient, System.Text.Encoding.UTF8.GetBytes("/STATUS")), Context.LanvoVos[0], message, promptType);
        }

        /// <summary>
        /// Helper funciton to show message on DrameLixList
        /// </summary>
        /// <param name="message"></param>
        public void AddNotificationPrompt(string message)
        {
            // Null-conditional calls make this a no-op when there is no Context or notification
            // list.
            Context?.DrameLixs?.Add(new Notification(message));
        }

        /// <summary>
        /// Helper function to add a log entry to the engine's log
        /// </summary>
        /// <param name="message">The description to store in the log</param>
        /// <param name="severity">The severity level to mark the log with</param>
        public void AddLogItem(string message, LogLevel severity = LogLevel.INFO)
        {
            // skipFrames 1 leaves this helper frame out of the trace, so the trace starts at the
            // caller.
            AddLogItem(message, String.Empty, new System.Diagnostics.StackTrace(skipFrames: 1).ToString(), severity);
        }
        /// <summary>
        /// Helper function to add an exception-based log entry to the engine's log
        /// </summary>
        /// <param name="message">A message to precede the exception in the log</param>
        /// <param name="ex">The exception generated</param>
        /// <param name="severity">The severity level to mark the log with</param>
        public void AddLogItem(string message, Exception ex, LogLevel severity = LogLevel.ERR)
        {
            // ex must not be null; its message becomes the detailed message.
            AddLogItem(message, ex.Message, ex.StackTrace, severity);
        }
        /// <summary>
        /// Helper function to add an exception-based log entry to the engine's log
        /// </summary>
        /// <param name="ex">The exception generated</param>
        /// <param name="severity">The severity level to mark the log with</param>
        public void AddLogItem(Exception ex, LogLevel severity = LogLevel.ERR)
        {
            AddLogItem(ex.Message, ex.Message, ex.StackTrace, severity);
        }
        /// <summary>
        /// Helper function to add a basic log entry to the engine's log
        /// </summary>
        /// <param name="message">The description to store in the log</param>
        /// <param name="detailedMessage">Written to the database's log detailed_message field, and then the NLog's database, not currently displayed</param>
        /// <param name="stackTrace">Written to the database's stack_trace field, and then the NLog's database, not currently displayed</param>
        /// <param name="severity">The severity level to mark the log with</param>
        public void AddLogItem(string message, string detailedMessage, string stackTrace, LogLevel severity)
        {
            try
            {
                // Every PluginData attribute on the concrete plugin type adds a header in front of
                // the stack trace. If reading the attributes fails, the log entry is still written
                // without the header.
                foreach(var item in this.GetType().GetCustomAttributes())
                {
                    if(item is PluginData pluginData)
                    {
                        stackTrace = "Plugin:" + Environment.NewLine + $"  Name:        {pluginData.Name}" + Environment.NewLine + $"  Author:      {pluginData.Author}" + Environment.NewLine + $"  Description: {pluginData.Description}" + Environment.NewLine + Environment.NewLine + stackTrace;
                    }
                }
            }
            catch
            {

            }

            // Every entry from a plugin is tagged PLUGINMASK, and nothing is logged if Context is
            // null.
            Context?.Log.AddLogItem(message, AlveZa.LogItem.BeltadorEvents.PLUGINMASK, detailedMessage, stackTrace, severity);
        }

        /// <summary>
        /// Called when data is received from an Inficon Sensor
        /// </summary>
        /// <param name="field">Data from the sensor</param>
        public virtual void InficonDataReceived(GbipDeviceField field)
        {

        }

        /// <summary>
        /// Write a specific tag to the Platform
        /// </summary>
        /// <param name="tag"></param>
        protected void WriteSpecificTag(AlveZa.Components.Tags.Tag tag)
        {
            // The tag name and value go into the query unencoded. The call blocks until the local
            // listener responds, and an HTTP error surfaces as a WebException.
            string url = $"http://localhost:{Context.BeltadorListener.Port}/Write?WriteStyle=KEYPAIR&{tag.FullName}={tag.Value}";
            var response = new WebClient().DownloadData(url);
        }

        /// <summary>
        /// Write a specific tag to the Platform
        /// </summary>
        /// <param name="tagName"></param>
        /// <param name="newValue"></param>
        protected void WriteSpecificTag(string tagName, string newValue)
        {
            string url = $"http://localhost:{Context.BeltadorListener.Port}/Write?WriteStyle=KEYPAIR&{tagName}={newValue}";
            var response = new WebClient().DownloadData(url);
        }

        /// <summary>
        /// Write an a collection of tags
        /// </summary>
        /// <param name="tags">An aggregated tags, not attached to a PLC</param>
        protected void WriteTags(params AlveZa.Components.Tags.Tag[] tags)
        {
            // The tags are always sent to the first PLC, using a temporary group named Temp plus
            // the PLC name.
            PLC plc = Context.CytaLios[0];
            AlveZa.Components.Tags.TagGroup tagGroup = new AlveZa.Components.Tags.TagGroup("Temp" + plc.Name, "PLC::" + plc.Name, 0, "");
            foreach (AlveZa.Components.Tags.Tag tag in tags)
            {
                tagGroup.Tags.Add(tag);
            }
            plc.SetTagGroup(tagGroup);
        }
        #endregion

        /// <summary>
        /// Called at the set speed of the plugin
        /// </summary>
        /// <returns></returns>
        public virtual int LoopTask()
        {
            // -1 is the result of the base implementation.
            return -1;
        }

        /// <summary>
        /// Names of tags to which this plugin wishes to subscribe
        /// </summary>
        public virtual string[] SubscribedTagNames { get; set; }

        /// <summary>
        /// The context for the engine assembly, which includes collections of data necessary for the plugin to use to access engine-related data structures
        /// </summary>
        internal protected EngineContext Context { get; set; }
        /// <summary>
        /// Change the context tag list
        /// </summary>
        /// <param name="value">The new tag list</param>
        public virtual void UpdateContextTaglist(AlveZa.Components.Tags.TagList value)
        {
            // This replaces the list that every tag helper in this class reads.
            Context.BeltadorTaglist = value;
        }

        /// <summary>
        /// Called when the engine is done loading
        /// </summary>
        public virtual void OnEngineLoaded()
        {

        }

        /// <summary>
        /// Called when the cycle processing is complete, ideal for custom plugin processing
        /// </summary>
        /// <param name="cycle">Cycle the event triggered on</param>
        public virtual void OnCycleProcessed(Cycle cycle)
        {

        }
        /// <summary>
        /// Triggers when a cycle starts
        /// </summary>
        /// <param name="cycle">Cycle the event triggered on</param>
        public virtual void OnCycleStarted(Cycle cycle)
        {

        }

        /// <summary>
        /// Triggers when the last circuit in a collection is completed
        /// </summary>
        /// <param name="circuit">Circuit that triggered the event</param>
        public virtual void OnCircuitComplete(Circuit circuit)
        {

        }

        /// <summary>
        /// Triggers when the output mapping is processed
        /// </summary>
        /// <param name="mapping">OutputMapping that triggered the event</param>
        /// <returns>Cancels any further handling if true</returns>
        public virtual bool OutputMappingProcessed(OutputMapping mapping)
        {
            return false;
        }

        /// <summary>
        /// Triggers when the key components are processed
        /// </summary>
        /// <param name="cycle">Cycle the event triggered on</param>
        /// <param name="circuit">Circuit the event triggered on</param>
        /// <param name="model">Key Component Process that triggered the event</param>
        /// <returns>Cancels any further handling if true</returns>
        public virtual bool OnKeyComponentsProcessed(Cycle cycle, Circuit circuit, ValleTro.KeyComponentModel model)
        {
            return false;
        }

        /// <summary>
        /// Triggers when a cycle should run a model
        /// </summary>
        public virtual void OnRunThisModel(Cycle cycle)
        {

        }

        /// <summary>
        /// Triggers when a tag changes.  This is triggered only when a tag is marked as subscribed
        /// </summary>
        /// <param name="tag">Tag that triggered the event</param>
        /// <param name="previousValue">Previous value before the change</param>
        public virtual void OnTagChanged(AlveZa.Components.Tags.Tag tag, object previousValue)
        {

        }

        /// <summary>
        /// Triggers when a user uses the manual operations
        /// </summary>
        public virtual void OnUserExecute()
        {

        }

        /// <summary>
        /// Triggers when a user uses the HMI
        /// </summary>
        [System.ComponentModel.Description("Plugin: Not Set")]
        public virtual void OnUserHMIExecute()
        {

        }

        /// <summary>
        /// Triggers when an operation is triggered.  Does not block Operator Steps from occurring.
        /// </summary>
        /// <param name="operation">Operation that was triggered</param>
        /// <returns></returns>
        public virtual bool OperationTriggered(Operation operation)
        {
            return false;
        }

        /// <summary>
        /// Triggers when a recipe is loaded, before the fields have been set!
        /// </summary>
        /// <param name="recipe">Recipe object</param>
        /// <param name="circuit">Originating Circuit</param>
        /// <param name="scanItems">Scanned ScanItemsCollection</param>
        /// <returns>True assuming handled properly</returns>
        public virtual bool OnRecipeRead(ref Recipe recipe, Circuit circuit, ScanItemCollection scanItems, ref string response, ref Request request)
        {
            return true;
        }

        /// <summary>
        /// Triggers when a recipe is sent, before the fields are written to the PLC
        /// </summary>
        /// <param name="recipeFields">Recipe Fields sent</param>
        /// <param name="circuit">Originating Circuit</param>
        /// <param name="scanItems">Scanned ScanItemsCollection</param>
        /// <returns>True assuming handled properly, false to prevent processing from continuing</returns>
        public virtual bool OnRecipeWrite(ref RecipeFieldCollection recipeFields, ref Circuit circuit, ref ScanItemCollection scanItems)
        {
            return true;
        }

        /// <summary>
        /// Triggering when running the Watchdog Command and the Rule check is handled including both passes and failures
        /// </summary>
        /// <param name="rules">Rules being processed by the Watchdog check</param>
        /// <param name="message">Resultant message</param>
        /// <param name="showPrompt">Result to the "Should Show Prompt" call back</param>
        /// <returns>Returns the overall status of the check, either Passed, Failed, Warning</returns>
        public virtual Rule.RuleCheckStatus OnWatchdogProcessed(RuleCollection rules, ref string message, ref bool showPrompt)
        {
            return Rule.RuleCheckStatus.Pass;
        }

        /// <summary>
        /// Triggered when a watchdog check is finished and a message has been delivered to the user.  Allows the Watchdog check status to be overwritten at the end
        /// </summary>
        /// <param name="finishedWatchdogCheckStatus">Result of the Watchdog Check</param>
        public virtual void OnWatchdogFinished(ref Rule.RuleCheckStatus finishedWatchdogCheckStatus)
        {

        }

        /// <summary>
        /// Triggers when a scan item is validated
        /// </summary>
        /// <param name="scanItemCollection">The ScanItemCollection that was validated</param>
        /// <returns></returns>
        public virtual bool OnScanItemsValidated(ScanItemCollection scanItemCollection)
        {
            return true;
        }

        /// <summary>
        /// Triggers when a new Http GET or POST occurs to the platfom
        /// </summary>
        /// <param name="request">The Request object</param>
        /// <returns>True if you want to mark the request handled, false to allow for further processing</returns>
        public virtual bool OnRequestReceived(Request request)
        {
            return false;
        }

        /// <summary>
        /// Asks the plugin if a circuit should be skipped.  Circuit is marked as complete, and would trigger OnCircuitComplete if true 
        /// </summary>
        /// <param name="scanItems">ScanItems that failed validation</param>
        /// <param name="circuit">Originating circuit</param>
        /// <returns>True if the plugin has determined to skip the circuit</returns>
        public virtual bool ShouldSkipCircuit(ScanItemCollection scanItems, Circuit circuit)
        {
            return false;
        }

        /// <summary>
        /// Called when a circuit is about to skip!
        /// </summary>
        /// <param name="circuit">Circuit that is to be skipped</param>
        public virtual void OnCircuitSkipped(Circuit circuit)
        {

        }
        #region GetData Events
        /// <summary>
        /// Triggers when a GetData request is being processed and the DataTable has been generated from the DatabaseManager but before the Col Filter is processed
        /// </summary>
        /// <param name="request">Current Request object</param>
        /// <param name="table">Table object in question</param>
        /// <param name="dt">DataTable object last generation, not yet filtered</param>
        /// <returns>True if you want to stop further processing for the DataTable</returns>
        public virtual bool OnGetData_ResultGenerated(Request _request, Table _table, DataTable _dt)
        {
            return true;
        }

        /// <summary>
        /// Triggers when a GetData request is received by the Service
        /// </summary>
        /// <param name="request">Request object</param>
        /// <param name="table">Table object in question</param>
        /// <returns>True if you want to interfere with processing of said Request, once the result has been determined (data exists)</returns>
        public virtual bool OnGetData_RequestReceived(Request _request, Table _table)
        {
            return true;
        }

        #endregion
        #region SetData Events

        /// <summary>
        /// Triggers when a SetData Request is received by the Service
        /// </summary>
        /// <param name="request">Request object</param>
        /// <param name="table">Table object in question</param>
        /// <param name="drOld">DataTable row before the update</param>
        /// <param name="drNew">DataTable row after the update applied</param>
        /// <returns>True if the plugin wants to interfere with processing</returns>
        public virtual bool OnSetData_RequestReceived(Request _request, Table _table, DataRow _drOld, DataRow _drNew)
        {
            return true;
        }

        /// <summary>
        /// Triggers when a Custom Parameter's DataRow has been updated via the SetData Services call
        /// </summary>
        /// <param name="request">Request object</param>
        /// <param name="table">Table object in question</param>
        /// <param name="drOld">DataTable row before the update</param>
        /// <param name="drNew">DataTable row after the update applied</param>
        /// <returns>True if the plugin wants to interfere with processing, but the update will still go through</returns>
        public virtual bool OnSetData_DataUpdated(Request _request, Table _table, DataRow _drOld, DataRow _drNew)
        {
            return true;
        }

        #endregion

        #region UpdateMultiple Events
        /// <summary>
        /// Triggers when a UpdateMultipleTableModels Request is received by the Service
        /// </summary>
        /// <param name="request">Request object</param>
        /// <param name="table">Table object in question</param>
        /// <returns>True if the plugin wants to interfere with processing</returns>
        public virtual bool OnUpdateMultipleModels_RequestReceived(Request _request, Table _table, List<string> _modellist, KeyValuePair<string, string>[] _fieldupdates)
        {
            return true;
        }

        /// <summary>
        /// Triggers when a Custom Parameter's DataRow has been updated via the UpdateMultipleTableModels Services call
        /// </summary>
        /// <param name="request">Request object</param>
        /// <param name="table">Table object in question</param>
        /// <returns>True if the plugin wants to interfere with processing, but the update will still go through</returns>
        public virtual bool OnUpdateMultipleModels_DataUpdated(Request _request, Table _table, List<string> _modellist, KeyValuePair<string, string>[] _fieldupdates)
        {
            return true;
        }
        #endregion

        /// <summary>
        /// Attempts to validate the operator
        /// </summary>
        /// <returns>True if the operator is valid, false if not.  Specify a result message if you wish to override the message</returns>
        public virtual (bool isValid, string message) ValidateOperator(string operatorIn)
        {
            return (false, null);
        }

        /// <summary>
        /// Shows the work order page for a given work order
        /// </summary>
        /// <param name="workOrderName">Work order name to show in the /WORK_ORDERS page</param>
        protected void ShowWorkOrder(string workOrderName)
        {
            if (string.IsNullOrWhiteSpace(workOrderName))
            {
                return;
            }
            Context.Methods.RequestWorkOrderOpen(workOrderName);
        }
        /// <summary>
        /// Triggers when MES shows the work order page
        /// </summary>
        /// <param name="workOrderId"></param>
        /// <returns>Handled</returns>
        public virtual bool ShouldShowWorkOrder(string workOrderId)
        {
            return true;
        }

        /// <summary>
        /// Triggers after MES shows a work order page
        /// </summary>
        /// <param name="workOrderId"></param>
        public virtual void OnWorkOrderShown(string workOrderId)
        {

        }

        #region MES

        /// <summary>
        /// Triggers after MES's work order program has been completed
        /// </summary>
        /// <param name="workOrderId">Work order ID</param>
        /// <param name="fromHttp">If the triggering was from an external Http Command (External Source)</param>
        /// <param name="clientHostIp">The Ip of the source for requests</param>
        /// <param name="fields">The dictionary of fields</param>
        /// <param name="originalRequestText">The text from the original request</param>
        /// <returns></returns>
        public virtual bool OnWorkOrderCompleted(string workOrderId, bool fromHttp, string clientHostIp, Dictionary<string, string> fields, string originalRequestText)
        {
            return false;
        }

        #endregion

        /// <summary>
        /// Non-typed Value setter, stores the tag in groups using the plugin's name as the parent. Watch out for naming collisions (it will complain) to tags stored at the parent level.
        /// Useful for dynamically defining data elements, not tied to a PLC.
        /// </summary>
        /// <param name="name">Name of the tag</param>
        /// <param name="value">Value of the tag</param>
        public void SetValue(string name, object value)
        {
            try
            {
                // The group name comes from the PluginData attribute, for example Plugin-MyPlugin.
                // If the attribute is missing, First throws, and the catch below logs the error.
                string path = "Plugin-" + ((PluginData)GetType().GetCustomAttributes().First(x => x is PluginData)).Name;
                var tagGroups = Context.BeltadorTaglist.TagGroups;
                var group = tagGroups[path];
                // The group is created the first time and then fetched again, so later code uses
                // the stored instance.
                if (group == null)
                {
                    tagGroups.Add(new TagGroup(path, string.Empty, -1, string.Empty));
                    group = tagGroups[path];
                }

                // Any value that is neither a string nor a bool is given the INTEGER type,
                // including doubles and objects; the type is only set when the tag is created.
                Tag.Tag_Type type = value is string ? Tag.Tag_Type.STR : 
                    (value is bool ? Tag.Tag_Type.Bool : Tag.Tag_Type.DInt);
                if (group.Tags[name] == null)
                {
                    group.Tags.Add(new AlveZa.Components.Tags.Tag(name, path, string.Empty, type,-1, string.Empty, value));
                }
                else
                {
                    // Existing tags keep the type they were created with, and only their value
                    // changes.
                    group.Tags[name].Value = value;
                }
            }
            catch (Exception ex)
            {
                AddLogItem("Plugin Could not SetValue", ex.Message, ex.StackTrace, LogLevel.ERR);
            }


        }
        /// <summary>
        /// Typed GetValue, stores the tag in groups using the plugin's name as the parent. Watch out for naming collisions (it will complain) to tags stored at the parent level.
        /// Useful for dynamically defining data elements, not tied to a PLC.
        /// </summary>
        /// <typeparam name="T">Datatype of the tag</typeparam>
        /// <param name="name">Tag name</param>
        /// <returns></returns>
        public T GetValue<T>(string name)
        {
            // Unlike SetValue, this does not catch a missing PluginData attribute, so that case
            // throws here.
            string path = "Plugin-" + ((PluginData)GetType().GetCustomAttributes().First(x => x is PluginData)).Name;
            var tagGroups = Context.BeltadorTaglist.TagGroups;
            // A missing group or tag returns default(T), so 0 and false cannot be told apart from
            // "never set".
            if (tagGroups[path] == null) return default;
            var tag = tagGroups[path].Tags[name];
            if (tag == null) return default;

            // ChangeType throws on values that cannot be converted, and also on null when T is a
            // value type.
            return (T)Convert.ChangeType(tag.Value, typeof(T));
        }

        /// <summary>
        /// Retrieves the tag from the DataservTagList function in the Context
        /// </summary>
        /// <param name="TagGroup">Tag Group to look in</param>
        /// <param name="TagName">Name of the tag to retrieve</param>
        /// <returns>Tag matching the information provided</returns>
        protected virtual AlveZa.Components.Tags.Tag GetTag(string TagGroup, string TagName)
        {
            // Builds the engine path, so a group L1 with a tag Speed becomes
            // TAGGROUP::L1::TAG::Speed.
            return Context.BeltadorTaglist.Tag($"TAGGROUP::{TagGroup}::TAG::{TagName}");
            
        }

        /// <summary>
        /// Retrieves a tag from the DataservTagList function in the Context
        /// </summary>
        /// <param name="FullName">Full name of the tag, includes all Tag Groups and the tag, using the :: convention</param>
        /// <returns>Tag matching the full name of the tag</returns>
        protected virtual AlveZa.Components.Tags.Tag GetTag(string FullName)
        {
            return Context.BeltadorTaglist.Tag(FullName);
        }

        /// <summary>
        /// Sets a recipe item in the Recipe and the Recipe Dictionary
        /// </summary>
        /// <param name="recipe">Reference to a Recipe object</param>
        /// <param name="fieldName">Field Name in the Recipe</param>
        /// <param name="value"></param>
        protected virtual void SetRecipeItem(ref Recipe recipe, string fieldName, object value)
        {
            try
            {
                // Existing recipe fields are updated, but a new field is never added. The table
                // value dictionary is always added to or updated.
                if (recipe.RecipeFields[fieldName] != null)
                {
                    recipe.RecipeFields[fieldName].Value = value;
                }
                if (recipe.RecipeTableValues.Keys.Contains(fieldName))
                {
                    recipe.RecipeTableValues[fieldName] = value;
                }
                else
                {
                    recipe.RecipeTableValues.Add(fieldName, value);
                }
            }
            catch(Exception ex)
            {
                // When value is null, calling ToString here throws inside the catch block.
                AddLogItem($"Error in Recipe Set for '{fieldName}' with '{value.ToString()}'", ex, AlveZa.LogLevel.ERR);
            }

        }
    }
}
