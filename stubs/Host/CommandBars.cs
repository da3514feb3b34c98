// Stand-in for the host's SDK (Act.UI.Core): the explorer and its command bars. A control's key is
// its command; a bar's keyed lookup finds the control with that key at any depth, sub-items
// included. Every change bumps Version so the host window can redraw its bars.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;

namespace Act.UI.Core
{
    public class Explorer
    {
        public CommandBars CommandBarCollection { get; } = new CommandBars();
    }

    public enum CommandBarType
    {
        Menu,
        Toolbar,
        Contact,
        Company,
        Group,
        Opportunity
    }

    public class CommandBars : CollectionBase
    {
        /// <summary>Bumped on every change to a bar or control, so the window knows to redraw.</summary>
        public static int Version;

        public CommandBar this[int index]
        {
            get { return (CommandBar)List[index]; }
        }

        public CommandBar this[string name]
        {
            get
            {
                foreach (CommandBar bar in List)
                    if (bar.Name == name)
                        return bar;
                return null;
            }
        }

        public int Add(CommandBar bar)
        {
            Version++;
            return List.Add(bar);
        }
    }

    public class CommandBar
    {
        private bool visible = true;

        public CommandBar(string name, CommandBarType type, bool customBar = false)
        {
            Name = name;
            Type = type;
            CustomBar = customBar;
        }

        public string Name { get; }
        public CommandBarType Type { get; }
        public bool CustomBar { get; }
        public CommandBarControls ControlCollection { get; } = new CommandBarControls();

        public bool IsVisible
        {
            get { return visible; }
            set { visible = value; CommandBars.Version++; }
        }
    }

    public class CommandBarControls : CollectionBase
    {
        public CommandBarControl this[int index]
        {
            get { return (CommandBarControl)List[index]; }
        }

        /// <summary>The control whose command is the key, at any depth; null when there is none.</summary>
        public CommandBarControl this[string key]
        {
            get { return Find(key); }
        }

        public CommandBarControl Find(string command)
        {
            foreach (CommandBarControl control in List)
            {
                CommandBarControl found = control.FindWithin(command);
                if (found != null)
                    return found;
            }
            return null;
        }

        public bool Contains(string command)
        {
            return Find(command) != null;
        }

        public int Add(CommandBarControl control)
        {
            control.Parent = this;
            CommandBars.Version++;
            return List.Add(control);
        }

        public void Remove(CommandBarControl control)
        {
            if (List.Contains(control))
                List.Remove(control);
        }

        protected override void OnRemoveComplete(int index, object value)
        {
            CommandBars.Version++;
        }
    }

    public class CommandBarControl : IDisposable
    {
        public enum ItemDisplayStyle
        {
            Text,
            ShowText,
            ShowAll,
            IconAndText,
            hIconOnlyAndText
        }

        public delegate void ItemClicked(object sender, EventArgs e);

        public event ItemClicked Click;

        private readonly List<CommandBarControl> subItems = new List<CommandBarControl>();
        private readonly EventHandler handler;

        protected CommandBarControl(string text, string toolTip, EventHandler handler, string command)
        {
            Text = text;
            ToolTipText = toolTip;
            this.handler = handler;
            Command = command;
        }

        public string Command { get; set; }
        public string Text { get; set; }
        public string ToolTipText { get; set; }
        public Icon Icon { get; set; }
        public bool HasSeparator { get; set; }
        public bool IsVisible { get; set; } = true;
        public ItemDisplayStyle DisplayStyle { get; set; }
        public CommandBarControls Parent { get; set; }

        public CommandBarControl[] SubItems
        {
            get { return subItems.ToArray(); }
        }

        public void AddSubItem(CommandBarControl item)
        {
            AddSubItem(item, subItems.Count);
        }

        /// <summary>Inserts at the index, or last when the menu holds fewer items.</summary>
        public void AddSubItem(CommandBarControl item, int index)
        {
            subItems.Insert(Math.Min(index, subItems.Count), item);
            CommandBars.Version++;
        }

        public void RemoveSubItem(CommandBarControl item)
        {
            subItems.Remove(item);
            CommandBars.Version++;
        }

        public bool ContainsSubItem(string command)
        {
            return subItems.Exists(item => item.Command == command);
        }

        internal CommandBarControl FindWithin(string command)
        {
            if (Command == command)
                return this;
            foreach (CommandBarControl item in subItems)
            {
                CommandBarControl found = item.FindWithin(command);
                if (found != null)
                    return found;
            }
            return null;
        }

        /// <summary>What a click does: the Click event and the handler given when it was made.</summary>
        public void PerformClick()
        {
            Click?.Invoke(this, EventArgs.Empty);
            handler?.Invoke(this, EventArgs.Empty);
        }

        public void Dispose()
        {
        }
    }

    public class CommandBarButton : CommandBarControl
    {
        public CommandBarButton(string text, string toolTip, EventHandler handler, string command, Image image, Image largeImage)
            : base(text, toolTip, handler, command)
        {
        }

        public CommandBarButton(string text, string toolTip, EventHandler handler, string command, string category)
            : base(text, toolTip, handler, command)
        {
        }
    }
}
