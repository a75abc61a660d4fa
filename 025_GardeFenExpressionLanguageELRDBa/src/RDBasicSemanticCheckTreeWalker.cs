/*
 * Type-checks an expression tree by walking it recursively and returning the FMType that each
 * subtree evaluates to. Every actual rule check is delegated to SemanticCheckUtil against an
 * FMSemanticEnv. exprCheck is the entry point: it hands the root to expr, which handles operators
 * and literals and passes reference-like nodes to primaryExpression, which in turn calls parenArgs
 * for function arguments. Each rule reports its end position through the inherited retTree_, so
 * every caller reads retTree_ right after a call and before making another. Semantic actions run
 * only when inputState.guessing is zero, which lets primaryExpression try a lookahead match
 * without triggering checks.
 */
using System;
using System.Collections;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.ExpressionLanguage.ELUtil;
using GardeFen.ExpressionLanguage.ELCommon;
using antlr.collections;

namespace GardeFen.ExpressionLanguage.ELRDBasic {
	/// <summary>
	/// Tree walker whose rules each take the current node, consume one subtree, and leave the node
	/// after it in retTree_.
	/// </summary>
	public   class RDBasicSemanticCheckTreeWalker : antlr.TreeParser {
		/// <summary>
		/// Token type codes that must equal the node types in the trees being walked; the same
		/// values appear in RDBasicSemanticCheckTreeWalkerTokenTypes and as indices into
		/// tokenNames_.
		/// </summary>
		public const int EOF = 1;
		public const int NULL_TREE_LOOKAHEAD = 3;
		public const int LNOT = 4;
		public const int LOR = 5;
		public const int LAND = 6;
		public const int LXOR = 7;
		public const int EQUAL = 8;
		public const int NOT_EQUAL = 9;
		public const int LTHAN = 10;
		public const int GTHAN = 11;
		public const int LE = 12;
		public const int GE = 13;
		public const int REFROOT = 14;
		public const int REFSELF = 15;
		public const int REFSELFIDX = 16;
		public const int REFPARENT = 17;
		public const int REFPARAM = 18;
		public const int TRUE = 19;
		public const int FALSE = 20;
		public const int UNARY_PLUS = 21;
		public const int UNARY_MINUS = 22;
		public const int INDEX_OP = 23;
		public const int PLUS = 24;
		public const int MINUS = 25;
		public const int STAR = 26;
		public const int DIV = 27;
		public const int EXP = 28;
		public const int ID = 29;
		public const int LPAREN = 30;
		public const int LBRACK = 31;
		public const int RBRACK = 32;
		public const int DOT = 33;
		public const int COMMA = 34;
		public const int RPAREN = 35;
		public const int INTEGER_LITERAL = 36;
		public const int REAL_LITERAL = 37;
		public const int STRING_LITERAL = 38;
		public const int WS = 39;
		public const int NEWLINE = 40;
		public const int SL_COMMENT = 41;
		public const int ESC = 42;
		public const int DECIMAL_DIGIT = 43;
		public const int EXPONENT_PART = 44;
		public const int SIGN = 45;
		public const int QUOTE = 46;
		public const int VBSCRIPT = 47;
		
		
		/// <summary>
		/// Installs tokenNames_ as the inherited tokenNames table, indexed by token type code.
		/// </summary>
		public RDBasicSemanticCheckTreeWalker() {
			tokenNames = tokenNames_;
		}
		
	/// <summary>
	/// Untyped entry point: it converts the environment argument, checks the whole tree through
	/// expr, and returns the resulting FMType as an object, or null while guessing.
	/// restrictToReference is forwarded unchanged, so it applies to the root node of the tree.
	/// </summary>
	public object  exprCheck(antlr.collections.AST _t,
		 object envSemantic, bool restrictToReference
	)
{
		object result;
		
		antlr.collections.AST exprCheck_AST_in = (antlr.collections.AST)_t;
		// The cast throws InvalidCastException unless envSemantic is an FMSemanticEnv; a null
		// argument passes the cast and stays null.
		FMSemanticEnv env = (FMSemanticEnv) envSemantic;
		result = null;
		FMType r;
		
		
		r = expr(_t,env, restrictToReference);
		_t = retTree_;
		
		
		// Results are published only outside lookahead, as with every other action in the walker.
		if (0==inputState.guessing)
		{
			result = r;
		}
		// Leaves the position after the checked tree in retTree_ for the caller.
		retTree_ = _t;
		return result;
	}
	
	/// <summary>
	/// Checks one expression node and returns its type. Operands are always checked with
	/// restrictToReference false, so the restriction reaches only the node this call starts on.
	/// Every operator and literal node is passed to StopIfRef, while reference-like nodes go to
	/// primaryExpression with the flag intact.
	/// </summary>
	public FMType  expr(antlr.collections.AST _t,
		 FMSemanticEnv env, bool restrictToReference
	)
{
		FMType result;
		
		antlr.collections.AST expr_AST_in = (antlr.collections.AST)_t;
		antlr.collections.AST unaryPlusNode = null;
		antlr.collections.AST unaryMinusNode = null;
		antlr.collections.AST plusNode = null;
		antlr.collections.AST minusNode = null;
		antlr.collections.AST starNode = null;
		antlr.collections.AST divNode = null;
		antlr.collections.AST expNode = null;
		antlr.collections.AST lthanNode = null;
		antlr.collections.AST gthanNode = null;
		antlr.collections.AST leNode = null;
		antlr.collections.AST geNode = null;
		antlr.collections.AST equalNode = null;
		antlr.collections.AST notEqualNode = null;
		antlr.collections.AST landNode = null;
		antlr.collections.AST lorNode = null;
		antlr.collections.AST lxorNode = null;
		antlr.collections.AST lnotNode = null;
		antlr.collections.AST integerNode = null;
		antlr.collections.AST stringNode = null;
		antlr.collections.AST realNode = null;
		antlr.collections.AST trueNode = null;
		antlr.collections.AST falseNode = null;
		antlr.collections.AST vbscriptNode = null;
		result = null;
		
		// A missing node becomes ASTNULL so the switch can read Type without dereferencing null.
		if (_t == null) _t = antlr.TreeParser.ASTNULL;
		switch ( _t.Type )
		{
		case UNARY_PLUS:
		{
			// Each operator case saves its node, descends to the first child to check the operands
			// in order, then restores the saved node and steps to its next sibling, so retTree_
			// ends up just past the whole operator subtree.
			antlr.collections.AST __t10 = _t;
			unaryPlusNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,UNARY_PLUS);
			_t = _t.getFirstChild();
			FMType operand;
			// Passing false here keeps a reference restriction meant for the outer expression from
			// being applied to this operand.
			operand=expr(_t,env, false);
			_t = retTree_;
			_t = __t10;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				// Unary plus and minus pass the operand's type through unchanged; the operand has
				// already been checked before StopIfRef runs on this node.
				result = operand ; SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)unaryPlusNode);
			}
			break;
		}
		case UNARY_MINUS:
		{
			antlr.collections.AST __t11 = _t;
			unaryMinusNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,UNARY_MINUS);
			_t = _t.getFirstChild();
			FMType operand;
			operand=expr(_t,env, false);
			_t = retTree_;
			_t = __t11;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				result = operand ; SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)unaryMinusNode);
			}
			break;
		}
		case PLUS:
		{
			antlr.collections.AST __t12 = _t;
			plusNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,PLUS);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t12;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				// Arithmetic operators take their result type from CheckOperatorCompatibleType
				// applied to both operand types, after the restriction check on this node.
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)plusNode);result = SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)plusNode,left,right);
			}
			break;
		}
		case MINUS:
		{
			antlr.collections.AST __t13 = _t;
			minusNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,MINUS);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t13;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)minusNode);result = SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)minusNode,left,right);
			}
			break;
		}
		case STAR:
		{
			antlr.collections.AST __t14 = _t;
			starNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,STAR);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t14;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)starNode);result = SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)starNode,left,right);
			}
			break;
		}
		case DIV:
		{
			antlr.collections.AST __t15 = _t;
			divNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,DIV);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t15;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)divNode);result = SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)divNode,left,right);
			}
			break;
		}
		case EXP:
		{
			antlr.collections.AST __t16 = _t;
			expNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,EXP);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t16;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)expNode);result = SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)expNode,left,right);
			}
			break;
		}
		case LTHAN:
		{
			antlr.collections.AST __t17 = _t;
			lthanNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,LTHAN);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t17;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				// Comparisons use CheckOperatorCompatibleType only to validate the operand pair
				// and discard the type it returns; the result is always env.Boolean(), so
				// comparing two integer operands still yields the boolean type.
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)lthanNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)lthanNode,left,right);result = env.Boolean();
			}
			break;
		}
		case GTHAN:
		{
			antlr.collections.AST __t18 = _t;
			gthanNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,GTHAN);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t18;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)gthanNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)gthanNode,left,right);result = env.Boolean();
			}
			break;
		}
		case LE:
		{
			antlr.collections.AST __t19 = _t;
			leNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,LE);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t19;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)leNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)leNode,left,right);result = env.Boolean();
			}
			break;
		}
		case GE:
		{
			antlr.collections.AST __t20 = _t;
			geNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,GE);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t20;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)geNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)geNode,left,right);result = env.Boolean();
			}
			break;
		}
		case EQUAL:
		{
			antlr.collections.AST __t21 = _t;
			equalNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,EQUAL);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t21;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)equalNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)equalNode,left,right);result = env.Boolean();
			}
			break;
		}
		case NOT_EQUAL:
		{
			antlr.collections.AST __t22 = _t;
			notEqualNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,NOT_EQUAL);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t22;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)notEqualNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)notEqualNode,left,right);result = env.Boolean();
			}
			break;
		}
		case LAND:
		{
			antlr.collections.AST __t23 = _t;
			landNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,LAND);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t23;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				// Logical AND, OR and XOR follow the comparison pattern: the operands are checked
				// against each other rather than against boolean, and the result is env.Boolean().
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)landNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)landNode,left,right);result = env.Boolean();
			}
			break;
		}
		case LOR:
		{
			antlr.collections.AST __t24 = _t;
			lorNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,LOR);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t24;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)lorNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)lorNode,left,right);result = env.Boolean();
			}
			break;
		}
		case LXOR:
		{
			antlr.collections.AST __t25 = _t;
			lxorNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,LXOR);
			_t = _t.getFirstChild();
			FMType left;
			left=expr(_t,env, false);
			_t = retTree_;
			FMType right;
			right=expr(_t,env, false);
			_t = retTree_;
			_t = __t25;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)lxorNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)lxorNode,left,right);result = env.Boolean();
			}
			break;
		}
		case LNOT:
		{
			antlr.collections.AST __t26 = _t;
			lnotNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,LNOT);
			_t = _t.getFirstChild();
			FMType operand;
			operand=expr(_t,env, false);
			_t = retTree_;
			_t = __t26;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				// Negation checks its single operand against env.Boolean() as the second type. The
				// assignment inside the argument list is repeated after the call, so result is
				// env.Boolean() either way.
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)lnotNode);SemanticCheckUtil.CheckOperatorCompatibleType(env,(RDAST)lnotNode,operand,result = env.Boolean());result = env.Boolean();
			}
			break;
		}
		case INTEGER_LITERAL:
		{
			integerNode = _t;
			match(_t,INTEGER_LITERAL);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				// Literals are leaves: the node is consumed with no child descent and mapped
				// straight to an env type, INTEGER_LITERAL to Integer, STRING_LITERAL to String
				// and REAL_LITERAL to Double.
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)integerNode);result = env.Integer();
			}
			break;
		}
		case STRING_LITERAL:
		{
			stringNode = _t;
			match(_t,STRING_LITERAL);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)stringNode);result = env.String();
			}
			break;
		}
		case REAL_LITERAL:
		{
			realNode = _t;
			match(_t,REAL_LITERAL);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)realNode);result = env.Double();
			}
			break;
		}
		case TRUE:
		{
			trueNode = _t;
			match(_t,TRUE);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)trueNode);result = env.Boolean();
			}
			break;
		}
		case FALSE:
		{
			falseNode = _t;
			match(_t,FALSE);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)falseNode);result = env.Boolean();
			}
			break;
		}
		// Reference forms, indexing and member access are delegated with restrictToReference kept;
		// primaryExpression decides which of them the restriction rejects.
		case ID:
		case REFSELF:
		case REFSELFIDX:
		case REFPARENT:
		case REFROOT:
		case REFPARAM:
		case INDEX_OP:
		case DOT:
		{
			result=primaryExpression(_t,env, restrictToReference);
			_t = retTree_;
			break;
		}
		case VBSCRIPT:
		{
			// A VBSCRIPT node is consumed without any check or StopIfRef call, and result stays
			// null, so callers receive a null FMType for it.
			vbscriptNode = _t;
			match(_t,VBSCRIPT);
			_t = _t.getNextSibling();
			break;
		}
		default:
		{
			// Any node type not listed above is rejected with NoViableAltException.
			throw new antlr.NoViableAltException(_t);
		}
		 }
		retTree_ = _t;
		return result;
	}
	
	/// <summary>
	/// Checks reference-like nodes: built-in references, indexing, member access, function calls
	/// and plain variables. Built-in references, variables, fields and index results are not passed
	/// to StopIfRef. Only function calls are, so a call is the one form here that
	/// restrictToReference rejects.
	/// </summary>
	public FMType  primaryExpression(antlr.collections.AST _t,
		 FMSemanticEnv env, bool restrictToReference
	)
{
		FMType result;
		
		antlr.collections.AST primaryExpression_AST_in = (antlr.collections.AST)_t;
		antlr.collections.AST idx2 = null;
		antlr.collections.AST selfNode = null;
		antlr.collections.AST funcNode = null;
		antlr.collections.AST selfIdxNode = null;
		antlr.collections.AST parentNode = null;
		antlr.collections.AST rootNode = null;
		antlr.collections.AST paramNode = null;
		antlr.collections.AST dotNode = null;
		antlr.collections.AST fieldNode = null;
		antlr.collections.AST varNode = null;
		result = null;
		
		if (_t == null) _t = antlr.TreeParser.ASTNULL;
		switch ( _t.Type )
		{
		case INDEX_OP:
		{
			antlr.collections.AST __t28 = _t;
			idx2 = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,INDEX_OP);
			_t = _t.getFirstChild();
			FMType indexed;
			// The indexed part must itself be a primary expression and inherits the restriction,
			// while the index is a full expression checked without it. For INDEX_OP(x, 1), the
			// indexed type comes from CheckVar on x and the index type is env.Integer().
			indexed=primaryExpression(_t,env, restrictToReference);
			_t = retTree_;
			FMType index;
			index=expr(_t,env, false);
			_t = retTree_;
			_t = __t28;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				result = SemanticCheckUtil.CheckIndexOp(env, (RDAST) idx2,indexed,index);
			}
			break;
		}
		case REFSELF:
		{
			selfNode = _t;
			match(_t,REFSELF);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				// Each built-in reference is a leaf resolved against env by its own
				// SemanticCheckUtil method.
				result = SemanticCheckUtil.CheckSelf(env,(RDAST)selfNode);
			}
			break;
		}
		case REFSELFIDX:
		{
			selfIdxNode = _t;
			match(_t,REFSELFIDX);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				result = SemanticCheckUtil.CheckSelfIdx(env,(RDAST)selfIdxNode);
			}
			break;
		}
		case REFPARENT:
		{
			parentNode = _t;
			match(_t,REFPARENT);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				result = SemanticCheckUtil.CheckParent(env,(RDAST)parentNode);
			}
			break;
		}
		case REFROOT:
		{
			rootNode = _t;
			match(_t,REFROOT);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				result = SemanticCheckUtil.CheckRoot(env,(RDAST)rootNode);
			}
			break;
		}
		case REFPARAM:
		{
			paramNode = _t;
			match(_t,REFPARAM);
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				result = SemanticCheckUtil.CheckParam(env,(RDAST)paramNode);
			}
			break;
		}
		case DOT:
		{
			antlr.collections.AST __t29 = _t;
			dotNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
			match(_t,DOT);
			_t = _t.getFirstChild();
			FMType owner;
			// The owner is walked as a primary expression, then the next sibling must be an ID
			// naming the member; anything else makes match throw.
			owner=primaryExpression(_t,env, restrictToReference);
			_t = retTree_;
			fieldNode = _t;
			match(_t,ID);
			_t = _t.getNextSibling();
			_t = __t29;
			_t = _t.getNextSibling();
			if (0==inputState.guessing)
			{
				// The member's ID node, not the DOT node, is passed together with the owner's type
				// and the member name. For DOT(a, b), owner is the CheckVar type of a and the name
				// passed is b.
				result = SemanticCheckUtil.CheckField(env,(RDAST)fieldNode,owner, fieldNode.getText());
			}
			break;
		}
		default:
			if ((_t.Type==ID))
			{
				// An ID can be either a call or a variable, so a trial match decides: it succeeds
				// only when the ID's first child is an LPAREN node.
				bool synPredMatched31 = false;
				if ((_t.Type==ID))
				{
					antlr.collections.AST __t32 = _t;
					synPredMatched31 = true;
					// Raising guessing disables all actions during the trial, so no checks run and
					// no results are recorded.
					inputState.guessing++;
					try {
						{
						antlr.collections.AST __t33 = _t;
						antlr.collections.AST tmp2_AST_in = (antlr.collections.AST)_t;
						match(_t,ID);
						_t = _t.getFirstChild();
						antlr.collections.AST tmp3_AST_in = (antlr.collections.AST)_t;
						match(_t,LPAREN);
						_t = _t.getNextSibling();
						_t = __t33;
						_t = _t.getNextSibling();
						}
					}
					catch (antlr.RecognitionException)
					{
						// A failed trial match means only that this ID is not a call.
						synPredMatched31 = false;
					}
					// The trial consumed nodes, so the position is restored before the real match,
					// and guessing is lowered again whether the trial matched or not.
					_t = __t32;
					inputState.guessing--;
				}
				if ( synPredMatched31 )
				{
					antlr.collections.AST __t34 = _t;
					funcNode = _t==ASTNULL ? null :(antlr.collections.AST)_t;
					match(_t,ID);
					_t = _t.getFirstChild();
					antlr.collections.AST __t35 = _t;
					antlr.collections.AST tmp4_AST_in = (antlr.collections.AST)_t;
					match(_t,LPAREN);
					_t = _t.getFirstChild();
					ArrayList args;
					// The arguments are the children of the LPAREN node, which is itself the first
					// child of the function's ID node.
					args=parenArgs(_t,env);
					_t = retTree_;
					_t = __t35;
					_t = _t.getNextSibling();
					_t = __t34;
					_t = _t.getNextSibling();
					if (0==inputState.guessing)
					{
						// Calls are rejected under restrictToReference; otherwise CheckFunction
						// resolves the name against the list of argument types.
						SemanticCheckUtil.StopIfRef(restrictToReference, (RDAST)funcNode);result = SemanticCheckUtil.CheckFunction(env,(RDAST)funcNode, funcNode.getText(),args);
					}
				}
				else if ((_t.Type==ID)) {
					varNode = _t;
					match(_t,ID);
					_t = _t.getNextSibling();
					if (0==inputState.guessing)
					{
						// A bare ID with no call parentheses is checked as a variable by name.
						result = SemanticCheckUtil.CheckVar(env,(RDAST)varNode, varNode.getText());
					}
				}
				else
				{
					throw new antlr.NoViableAltException(_t);
				}
			}
			else
			{
				throw new antlr.NoViableAltException(_t);
			}
			break;
		}
		retTree_ = _t;
		return result;
	}
	
	/// <summary>
	/// Collects the types of consecutive sibling argument expressions into a list in order, each
	/// checked through expr without the reference restriction.
	/// </summary>
	public ArrayList  parenArgs(antlr.collections.AST _t,
		 FMSemanticEnv env
	)
{
		ArrayList args;
		
		antlr.collections.AST parenArgs_AST_in = (antlr.collections.AST)_t;
		args = new ArrayList();
		
		
		{
			for(;;)
			{
				if (_t == null) _t = ASTNULL;
				// The loop continues while the current node's type is in tokenSet_0_ and stops at
				// the first node outside it; past the last sibling the null node becomes ASTNULL
				// first.
				if ((tokenSet_0_.member(_t.Type)))
				{
					FMType arg;
					arg=expr(_t,env, false);
					_t = retTree_;
					if (0==inputState.guessing)
					{
						// Types are collected only outside lookahead, so during guessing the list
						// stays empty.
						args.Add(arg);
					}
				}
				else
				{
					break;
				}
			}
		}
		retTree_ = _t;
		return args;
	}
	

	/// <summary>
	/// Display names indexed by token type code, so entry 4 is the name for LNOT and entry 15 the
	/// name for REFSELF; slots 0 and 2 have no matching constant. Adding or reordering a token
	/// means changing this array, the constants above and the token types class together.
	/// </summary>
	public static readonly string[] tokenNames_ = new string[] {
		@"""<0>""",
		@"""EOF""",
		@"""<2>""",
		@"""NULL_TREE_LOOKAHEAD""",
		@"""NOT""",
		@"""OR""",
		@"""AND""",
		@"""XOR""",
		@"""EQUAL""",
		@"""NOT_EQUAL""",
		@"""LTHAN""",
		@"""GTHAN""",
		@"""LE""",
		@"""GE""",
		@"""ROOT""",
		@"""ME""",
		@"""ME_IDX""",
		@"""PARENT""",
		@"""PARAM""",
		@"""True""",
		@"""False""",
		@"""UNARY_PLUS""",
		@"""UNARY_MINUS""",
		@"""INDEX_OP""",
		@"""PLUS""",
		@"""MINUS""",
		@"""STAR""",
		@"""DIV""",
		@"""EXP""",
		@"""ID""",
		@"""LPAREN""",
		@"""LBRACK""",
		@"""RBRACK""",
		@"""DOT""",
		@"""COMMA""",
		@"""RPAREN""",
		@"""INTEGER_LITERAL""",
		@"""REAL_LITERAL""",
		@"""STRING_LITERAL""",
		@"""WS""",
		@"""NEWLINE""",
		@"""SL_COMMENT""",
		@"""ESC""",
		@"""DECIMAL_DIGIT""",
		@"""EXPONENT_PART""",
		@"""SIGN""",
		@"""QUOTE""",
		@"""VBSCRIPT"""
	};
	
	/// <summary>
	/// Builds the word array for tokenSet_0_: bit n set means parenArgs accepts token type n as the
	/// start of another argument.
	/// </summary>
	private static long[] mk_tokenSet_0_() {
		long[] data = { 141228188368880L, 0L};
		return data;
	}
	/// <summary>
	/// Built once at type initialization and only read afterwards.
	/// </summary>
	public static readonly antlr.collections.impl.BitSet tokenSet_0_ = new antlr.collections.impl.BitSet(mk_tokenSet_0_());
	
}
}
