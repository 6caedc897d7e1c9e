using System;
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

    public ValueWatcher(TagController controller)
    {
      this.Controller = controller;
      this.CancellationToken = new CancellationTokenSource();
      this.Interval = TimeSpan.FromSeconds(1.0);
      this.Tags.CollectionChanged += new NotifyCollectionChangedEventHandler(this.TagsOnCollectionChanged);
      this.TagPools.CollectionChanged += new NotifyCollectionChangedEventHandler(this.TagPoolsOnCollectionChanged);
    }

    private void TagPoolsOnCollectionChanged(
      object sender,
      NotifyCollectionChangedEventArgs e)
    {
      switch (e.Action)
      {
        case NotifyCollectionChangedAction.Add:
          foreach (object newItem in e.NewItems)
            ((TagPool) newItem).CollectionChanged += new NotifyCollectionChangedEventHandler(this.TagsOnCollectionChanged);
          break;
        case NotifyCollectionChangedAction.Remove:
          foreach (object oldItem in e.OldItems)
            ((TagPool) oldItem).CollectionChanged -= new NotifyCollectionChangedEventHandler(this.TagsOnCollectionChanged);
          break;
      }
    }

    private void TagsOnCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
    {
      switch (e.Action)
      {
        case NotifyCollectionChangedAction.Add:
          foreach (object newItem in e.NewItems)
            ((Tag) newItem).ValueUpdatedExternally += new Tag.ValueUpdatedExternallyHandler(this.TagOnValueChanged);
          break;
        case NotifyCollectionChangedAction.Remove:
          foreach (object oldItem in e.OldItems)
            ((Tag) oldItem).ValueUpdatedExternally -= new Tag.ValueUpdatedExternallyHandler(this.TagOnValueChanged);
          break;
      }
    }

    private async void TagOnValueChanged(Tag tag, object oldValue, object newValue)
    {
      if (this.AutoWrite)
        this.Controller.WriteTag(tag);
    }

    public void Start()
    {
      CancellationToken token = this.CancellationToken.Token;
      this.ScanTasks = new List<Task>();
      this.ScanTasks.Add(this.PeriodicTask((Action) (() => this.Controller.ReadTags((IList<Tag>) this.Tags)), this.Interval, token));
      foreach (TagPool tagPool in (Collection<TagPool>) this.TagPools)
      {
        TagPool tags = tagPool;
        this.ScanTasks.Add(this.PeriodicTask((Action) (() => tags.Read(this.Controller)), tags.Interval, token));
      }
      foreach (Task scanTask in this.ScanTasks)
        scanTask.Start();
    }

    public void Stop() => this.CancellationToken.Cancel();

    private Task PeriodicTask(Action action, TimeSpan interval, CancellationToken cancellationToken)
    {
      return new Task((Action) (async () =>
      {
        while (!cancellationToken.IsCancellationRequested)
        {
          action();
          try
          {
            await Task.Delay(interval, cancellationToken);
          }
          catch (TaskCanceledException)
          {
          }
        }
      }));
    }
  }
}
