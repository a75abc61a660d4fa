// Stand-in for the ANTLR 2.7 C# runtime (namespace antlr): tree nodes, the node factory and the
// helpers of generated tree-building code. Only the members the expression-language parts call.
using System;
using System.Reflection;
using antlr.collections;
using CAST = antlr.collections.AST;
using antlr.collections.impl;

namespace antlr.collections
{
    /// <summary>A tree node: child-sibling links, a type and a text.</summary>
    public interface AST
    {
        int Type { get; set; }
        void addChild(AST c);
        AST getFirstChild();
        AST getNextSibling();
        string getText();
        void setText(string text);
        void setType(int ttype);
        void setFirstChild(AST c);
        void setNextSibling(AST n);
        int getNumberOfChildren();
        void initialize(int t, string txt);
        void initialize(AST t);
        void initialize(Token t);
        string ToStringTree();
    }
}

namespace antlr.collections.impl
{
    /// <summary>Fixed-size list of nodes that ASTFactory.make turns into a tree.</summary>
    public class ASTArray
    {
        public int size = 0;
        public AST[] array;

        public ASTArray(int capacity) { array = new AST[capacity]; }

        public ASTArray add(AST node)
        {
            array[size++] = node;
            return this;
        }
    }

    /// <summary>Set of small integers kept as 64-bit words, as generated parsers build them.</summary>
    public class BitSet
    {
        protected long[] dataBits;

        public BitSet() : this(new long[1]) { }
        public BitSet(long[] bits) { dataBits = bits; }

        public virtual bool member(int el)
        {
            if (el < 0) return false;
            int n = el >> 6;
            if (n >= dataBits.Length) return false;
            return (dataBits[n] & (1L << (el & 63))) != 0;
        }

        public virtual void add(int el)
        {
            int n = el >> 6;
            if (n >= dataBits.Length)
            {
                long[] nb = new long[n + 1];
                Array.Copy(dataBits, nb, dataBits.Length);
                dataBits = nb;
            }
            dataBits[n] |= 1L << (el & 63);
        }
    }
}

namespace antlr
{
    /// <summary>
    /// The node type as generated parsers name it with only "using antlr;" in scope; every node
    /// class implements it, and the factory returns it.
    /// </summary>
    public interface AST : antlr.collections.AST
    {
    }

    public abstract class BaseAST : AST
    {
        protected BaseAST down;
        protected BaseAST right;

        public abstract int Type { get; set; }
        public abstract string getText();
        public abstract void setText(string text);
        public abstract void initialize(int t, string txt);
        public abstract void initialize(CAST t);
        public abstract void initialize(Token t);

        public virtual void setType(int ttype) { Type = ttype; }

        public virtual void addChild(CAST node)
        {
            if (node == null) return;
            BaseAST t = down;
            if (t != null)
            {
                while (t.right != null) t = t.right;
                t.right = (BaseAST)node;
            }
            else
            {
                down = (BaseAST)node;
            }
        }

        public virtual CAST getFirstChild() { return down; }
        public virtual CAST getNextSibling() { return right; }
        public virtual void setFirstChild(CAST c) { down = (BaseAST)c; }
        public virtual void setNextSibling(CAST n) { right = (BaseAST)n; }

        public virtual int getNumberOfChildren()
        {
            int n = 0;
            for (CAST t = down; t != null; t = t.getNextSibling()) n++;
            return n;
        }

        public override string ToString() { return getText(); }

        /// <summary>LISP-like form of this node and its children, e.g. " ( + 1 2 )".</summary>
        public virtual string ToStringTree()
        {
            string ts = "";
            if (down != null) ts += " (";
            ts += " " + ToString();
            for (CAST t = down; t != null; t = t.getNextSibling()) ts += t.ToStringTree();
            if (down != null) ts += " )";
            return ts;
        }
    }

    public class CommonAST : BaseAST
    {
        internal int ttype = Token.INVALID_TYPE;
        internal string text;

        public CommonAST() { }
        public CommonAST(Token tok) { initialize(tok); }

        public override int Type { get { return ttype; } set { ttype = value; } }
        public override string getText() { return text; }
        public override void setText(string text_) { text = text_; }

        public override void initialize(int t, string txt)
        {
            Type = t;
            setText(txt);
        }

        public override void initialize(CAST t)
        {
            setText(t.getText());
            Type = t.Type;
        }

        public override void initialize(Token tok)
        {
            setText(tok.getText());
            Type = tok.Type;
        }
    }

    /// <summary>A node that keeps the hidden tokens before and after its token.</summary>
    public class CommonASTWithHiddenTokens : CommonAST
    {
        protected CommonHiddenStreamToken hiddenBefore;
        protected CommonHiddenStreamToken hiddenAfter;

        public CommonASTWithHiddenTokens() { }
        public CommonASTWithHiddenTokens(Token tok) : base(tok) { }

        public virtual CommonHiddenStreamToken getHiddenAfter() { return hiddenAfter; }
        public virtual CommonHiddenStreamToken getHiddenBefore() { return hiddenBefore; }

        public override void initialize(Token tok)
        {
            CommonHiddenStreamToken t = tok as CommonHiddenStreamToken;
            base.initialize(tok);
            if (t != null)
            {
                hiddenBefore = t.getHiddenBefore();
                hiddenAfter = t.getHiddenAfter();
            }
        }
    }

    /// <summary>The node a tree parser reads in place of a missing one.</summary>
    public class ASTNULLType : AST
    {
        public int Type { get { return Token.NULL_TREE_LOOKAHEAD; } set { } }
        public void addChild(CAST c) { }
        public CAST getFirstChild() { return this; }
        public CAST getNextSibling() { return this; }
        public string getText() { return "<ASTNULL>"; }
        public void setText(string text) { }
        public void setType(int ttype) { }
        public void setFirstChild(CAST c) { }
        public void setNextSibling(CAST n) { }
        public int getNumberOfChildren() { return 0; }
        public void initialize(int t, string txt) { }
        public void initialize(CAST t) { }
        public void initialize(Token t) { }
        public string ToStringTree() { return getText(); }
        public override string ToString() { return getText(); }
    }

    /// <summary>Root and last child of the tree a generated rule is building.</summary>
    public class ASTPair
    {
        public CAST root;
        public CAST child;

        public void advanceChildToEnd()
        {
            if (child != null)
            {
                while (child.getNextSibling() != null) child = child.getNextSibling();
            }
        }

        public virtual ASTPair copy()
        {
            ASTPair tmp = new ASTPair();
            tmp.root = root;
            tmp.child = child;
            return tmp;
        }

        public override string ToString()
        {
            string r = root == null ? "null" : root.getText();
            string c = child == null ? "null" : child.getText();
            return "[" + r + "," + c + "]";
        }
    }

    /// <summary>
    /// Makes tree nodes of the class set by name (setASTNodeClass). The name is looked up in every
    /// loaded assembly, so node classes of other assemblies can be used.
    /// </summary>
    public class ASTFactory
    {
        protected Type defaultASTNodeTypeObject_ = typeof(CommonAST);
        protected Type[] heteroList_;

        public ASTFactory() { }
        public ASTFactory(string nodeTypeName) { setASTNodeClass(nodeTypeName); }
        public ASTFactory(Type nodeType) { setASTNodeType(nodeType); }

        /// <summary>Finds a type by full name in the loaded assemblies (the caller's too).</summary>
        public static Type FindType(string typeName)
        {
            Type t = Type.GetType(typeName, false);
            if (t != null) return t;
            foreach (Assembly a in AppDomain.CurrentDomain.GetAssemblies())
            {
                t = a.GetType(typeName, false);
                if (t != null) return t;
            }
            return null;
        }

        public virtual void setASTNodeClass(string t)
        {
            Type nt = FindType(t);
            if (nt == null) throw new TypeLoadException("Can't find AST node class " + t);
            setASTNodeType(nt);
        }

        public virtual void setASTNodeType(Type t)
        {
            if (!typeof(AST).IsAssignableFrom(t)) throw new ArgumentException(t.FullName + " is not an AST class");
            defaultASTNodeTypeObject_ = t;
        }

        public virtual void setASTNodeType(string t) { setASTNodeClass(t); }

        public virtual void setMaxNodeType(int NodeType)
        {
            if (heteroList_ == null || heteroList_.Length <= NodeType)
            {
                Type[] nl = new Type[NodeType + 1];
                if (heteroList_ != null) Array.Copy(heteroList_, nl, heteroList_.Length);
                heteroList_ = nl;
            }
        }

        public virtual void setTokenTypeASTNodeType(int tokenType, string nodeTypeName)
        {
            setMaxNodeType(tokenType);
            heteroList_[tokenType] = FindType(nodeTypeName);
        }

        protected virtual AST createFromType(int type)
        {
            Type t = defaultASTNodeTypeObject_;
            if (heteroList_ != null && type >= 0 && type < heteroList_.Length && heteroList_[type] != null)
                t = heteroList_[type];
            return (AST)Activator.CreateInstance(t);
        }

        public virtual AST create()
        {
            return (AST)Activator.CreateInstance(defaultASTNodeTypeObject_);
        }

        public virtual AST create(int type)
        {
            AST t = createFromType(type);
            t.initialize(type, "");
            return t;
        }

        public virtual AST create(int type, string txt)
        {
            AST t = createFromType(type);
            t.initialize(type, txt);
            return t;
        }

        public virtual AST create(CAST tr)
        {
            if (tr == null) return null;
            AST t = createFromType(tr.Type);
            t.initialize(tr);
            return t;
        }

        public virtual AST create(Token tok)
        {
            if (tok == null) return null;
            AST t = createFromType(tok.Type);
            t.initialize(tok);
            return t;
        }

        /// <summary>
        /// The copy is built from the factory's class for t's token type. The library's dup creates
        /// an instance of t's own runtime class instead and then initializes it from t.
        /// </summary>
        public virtual AST dup(CAST t) { return create(t); }

        /// <summary>Adds a child to the current tree (or starts it) and moves the child pointer.</summary>
        public virtual void addASTChild(ASTPair currentAST, CAST child)
        {
            if (child == null) return;
            if (currentAST.root == null)
            {
                currentAST.root = child;
            }
            else
            {
                if (currentAST.child == null) currentAST.root.setFirstChild(child);
                else currentAST.child.setNextSibling(child);
            }
            currentAST.child = child;
            currentAST.advanceChildToEnd();
        }

        /// <summary>Makes root the new root of the current tree; the old tree becomes its first child.</summary>
        public virtual void makeASTRoot(ASTPair currentAST, CAST root)
        {
            if (root == null) return;
            root.addChild(currentAST.root);
            currentAST.child = currentAST.root;
            currentAST.advanceChildToEnd();
            currentAST.root = root;
        }

        /// <summary>Tree from a root (nodes[0]) and children; a null root makes the first child the root.</summary>
        public virtual CAST make(params CAST[] nodes)
        {
            if (nodes == null || nodes.Length == 0) return null;
            CAST root = nodes[0];
            CAST tail = null;
            if (root != null) root.setFirstChild(null);
            for (int i = 1; i < nodes.Length; i++)
            {
                if (nodes[i] == null) continue;
                if (root == null) root = tail = nodes[i];
                else if (tail == null)
                {
                    root.setFirstChild(nodes[i]);
                    tail = root.getFirstChild();
                }
                else
                {
                    tail.setNextSibling(nodes[i]);
                    tail = tail.getNextSibling();
                }
                while (tail.getNextSibling() != null) tail = tail.getNextSibling();
            }
            return root;
        }

        public virtual CAST make(ASTArray nodes)
        {
            CAST[] a = new CAST[nodes.size];
            Array.Copy(nodes.array, a, nodes.size);
            return make(a);
        }
    }
}
