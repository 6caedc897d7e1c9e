/*
 * Reads loose tags and tag pools on a schedule and, with AutoWrite on, writes back tags whose
 * value is changed externally. Change handlers hook each tag added to Tags or any pool onto its
 * ValueUpdatedExternally event, unhook removed ones and record hooks in HookedTags. Start runs one
 * loop for Tags at Interval and one per pool at the pool's Interval, sharing a token that Stop
 * cancels.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Threading;
using System.Threading.Tasks;

namespace Melvirex.DevCom.Data
{
  public class ValueWatcher
  {
    public ObservableCollection<Tag> Tags { get; set; } = new ObservableCollection<Tag>();

    public ObservableCollection<TagPool> TagPools { get; set; } = new ObservableCollection<TagPool>();

    public TimeSpan Interval { get; set; }

    private List<Task> ScanTasks { get; set; }

    private TagController Controller { get; set; }

    private CancellationTokenSource CancellationToken { get; set; }

    public bool AutoWrite { get; set; }

    private List<Tag> HookedTags { get; } = new List<Tag>();

    public ValueWatcher(TagController controller)
    {
      this.Controller = controller;
      this.CancellationToken = new CancellationTokenSource();
      this.Interval = TimeSpan.FromSeconds(1.0);
      this.Tags.CollectionChanged += new NotifyCollectionChangedEventHandler(this.TagsOnCollectionChanged);
      this.TagPools.CollectionChanged += new NotifyCollectionChangedEventHandler(this.TagPoolsOnCollectionChanged);
    }

    /// <summary>
    /// A new pool's own change events feed the Tags handler, so tags later added to or removed from
    /// that pool are hooked and unhooked too.
    /// </summary>
    private void TagPoolsOnCollectionChanged(
      object sender,
      NotifyCollectionChangedEventArgs e)
    {
      switch (e.Action)
      {
        case NotifyCollectionChangedAction.Add:
          foreach (object newItem in e.NewItems)
          {
            ((TagPool) newItem).CollectionChanged += new NotifyCollectionChangedEventHandler(this.TagsOnCollectionChanged);
            foreach (object tag in (IEnumerable) newItem)
              this.Hook((Tag) tag);
          }
          break;
        case NotifyCollectionChangedAction.Remove:
          foreach (object oldItem in e.OldItems)
          {
            ((TagPool) oldItem).CollectionChanged -= new NotifyCollectionChangedEventHandler(this.TagsOnCollectionChanged);
            foreach (object tag in (IEnumerable) oldItem)
              this.Unhook((Tag) tag);
          }
          break;
      }
    }

    private void TagsOnCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
    {
      switch (e.Action)
      {
        case NotifyCollectionChangedAction.Add:
          foreach (object newItem in e.NewItems)
            this.Hook((Tag) newItem);
          break;
        case NotifyCollectionChangedAction.Remove:
          foreach (object oldItem in e.OldItems)
            this.Unhook((Tag) oldItem);
          break;
        case NotifyCollectionChangedAction.Reset:
          // A reset event carries no item lists, so every recorded hook is dropped and all tags in
          // Tags and every pool are hooked again.
          foreach (Tag tag in this.HookedTags.ToArray())
            this.Unhook(tag);
          foreach (Tag tag in this.Tags)
            this.Hook(tag);
          foreach (TagPool tagPool in this.TagPools)
          {
            foreach (object tag in (IEnumerable) tagPool)
              this.Hook((Tag) tag);
          }
          break;
      }
    }

    private void Hook(Tag tag)
    {
      tag.ValueUpdatedExternally += new Tag.ValueUpdatedExternallyHandler(this.TagOnValueChanged);
      this.HookedTags.Add(tag);
    }

    private void Unhook(Tag tag)
    {
      tag.ValueUpdatedExternally -= new Tag.ValueUpdatedExternallyHandler(this.TagOnValueChanged);
      this.HookedTags.Remove(tag);
    }

    /// <summary>
    /// The write runs synchronously on the thread that raised the event; with AutoWrite off nothing
    /// is sent.
    /// </summary>
    private async void TagOnValueChanged(Tag tag, object oldValue, object newValue)
    {
      if (this.AutoWrite)
        this.Controller.WriteTag(tag);
    }

    /// <summary>
    /// A cancelled token source is replaced so the watcher can restart. Pools are captured when
    /// Start runs; pools added later get no scan loop until Start is called again.
    /// </summary>
    public void Start()
    {
      if (this.CancellationToken.IsCancellationRequested)
        this.CancellationToken = new CancellationTokenSource();
      CancellationToken token = this.CancellationToken.Token;
      this.ScanTasks = new List<Task>();
      this.ScanTasks.Add(this.PeriodicTask(() => this.Controller.ReadTags(this.Tags), this.Interval, token));
      foreach (TagPool tagPool in this.TagPools)
      {
        // The local copy gives each closure its own pool.
        TagPool tags = tagPool;
        this.ScanTasks.Add(this.PeriodicTask(() => tags.Read(this.Controller), tags.Interval, token));
      }
      foreach (Task scanTask in this.ScanTasks)
        scanTask.Start();
    }

    public void Stop() => this.CancellationToken.Cancel();

    /// <summary>
    /// Returns an unstarted task that runs the action and then waits up to interval; cancelling
    /// wakes the wait at once, and the loop ends after the running action finishes.
    /// </summary>
    private Task PeriodicTask(Action action, TimeSpan interval, CancellationToken cancellationToken)
    {
      return new Task(() =>
      {
        while (!cancellationToken.IsCancellationRequested)
        {
          action();
          cancellationToken.WaitHandle.WaitOne(interval);
        }
      }, TaskCreationOptions.LongRunning);
    }
  }
}
